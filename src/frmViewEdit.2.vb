' Lets the user edit a file in a rich text box, loading it when the form activates and offering to
' save it back when the form closes. The file path comes from the form's Tag, so callers must set
' Tag before the form is shown. Errors in either event go to DisplayError.
Option Strict Off
Option Explicit On

Friend Class frmViewEdit
	Inherits System.Windows.Forms.Form
	
#Region "Upgrade Support "
	Private Shared m_vb6FormDefInstance As frmViewEdit
	Private Shared m_InitializingDefInstance As Boolean
	Public Shared Property DefInstance() As frmViewEdit
		Get
			' Builds a new shared form when none exists or when the previous one was disposed
			' after closing.
			If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
				m_InitializingDefInstance = True
				m_vb6FormDefInstance = New frmViewEdit()
				m_InitializingDefInstance = False
			End If
			DefInstance = m_vb6FormDefInstance
		End Get
		Set
			m_vb6FormDefInstance = Value
		End Set
	End Property
#End Region 
	
	Private Sub frmViewEdit_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated

		' Activated fires each time the form regains focus, so the file is reread from Tag each
		' time.
		On Error GoTo err_Renamed

		'UPGRADE_WARNING: Couldn't resolve default property of object Me.Tag. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		RichTextBox1.LoadFile(Me.Tag,1)

		Exit Sub
		
err_Renamed: 
        DisplayError("SOLRAZO IMPORT", "View Edit Form Activate")
	End Sub
	
	Private Sub frmViewEdit_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Closed

		
		On Error GoTo err_Renamed
		
		If MsgBox("Do you want to save the changes to the SOLRAZO File?", MsgBoxStyle.YesNo, "SOLRAZO File Save") = MsgBoxResult.Yes Then
			' Saves to the same Tag path, using the same stream type as the load.
			RichTextBox1.SaveFile(Me.Tag,1)
		End If
		
		Exit Sub
		
err_Renamed: 
        DisplayError("SOLRAZO IMPORT", "View Edit Form Unload")
	End Sub
End Class
