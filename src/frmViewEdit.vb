Option Strict Off
Option Explicit On
Friend Class frmViewEdit
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Activated fires every time the form gains focus; the file is reloaded from disk only while
    ''' the box holds no edits.
    ''' </summary>
    Private Sub frmViewEdit_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
        'load the rich textbox object

        On Error GoTo ErrorHandler

        ' Tag must hold the file path before the form is shown; with Option Strict Off, the Object
        ' value is passed as the path string.
        If Not RichTextBox1.Modified Then RichTextBox1.LoadFile(Tag, RichTextBoxStreamType.PlainText)

        Exit Sub

ErrorHandler:
        DisplayError("SOLRAZO IMPORT", "View Edit Form Activate")

    End Sub

    Private Sub frmViewEdit_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Closed
        'when we unload the form, see if we want to save the rtb back to the file

        On Error GoTo ErrorHandler

        ' The prompt is shown even when nothing was edited.
        If MsgBox("Do you want to save the changes to the SOLRAZO File?", MsgBoxStyle.YesNo, "SOLRAZO File Save") = MsgBoxResult.Yes Then

            ' Writes the text back as plain text to the same path in Tag, overwriting the original
            ' file.
            System.IO.File.WriteAllText(Tag, RichTextBox1.Text)

        End If
        Exit Sub

ErrorHandler:
        DisplayError("SOLRAZO IMPORT", "View Edit Form Unload")

    End Sub
End Class
