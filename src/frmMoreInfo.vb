Option Strict Off
Option Explicit On
''' <summary>
''' The wizard's Help window. frmWizard sets DefInstance's Text and, in Tag, the path of the help
''' document for the current screen, then shows it modally.
''' </summary>
Friend Class frmMoreInfo
    Inherits System.Windows.Forms.Form

    Private Shared m_DefInstance As frmMoreInfo

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' A disposed instance is replaced, so each Help click gets a window that can be shown.
    ''' </summary>
    Public Shared ReadOnly Property DefInstance() As frmMoreInfo
        Get
            If m_DefInstance Is Nothing OrElse m_DefInstance.IsDisposed Then
                m_DefInstance = New frmMoreInfo
            End If
            DefInstance = m_DefInstance
        End Get
    End Property

    Private Sub frmMoreInfo_Shown(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Shown
        'load the help document named by Tag

        On Error GoTo ErrorHandler

        RichTextBox1.LoadFile(Tag, RichTextBoxStreamType.RichText)

        Exit Sub

ErrorHandler:
        DisplayError("SOLRAZO IMPORT", "More Info Form Shown")

    End Sub
End Class
