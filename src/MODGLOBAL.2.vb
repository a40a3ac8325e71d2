Option Strict Off
Option Explicit On
''' <summary>
''' Holds state shared by the whole plug-in. Main sets SOLRAZOFileClass, sCADReaderCodes and
''' m_WorkstationDB before the wizard opens.
''' </summary>
Module modGlobal
	
'Global Variables for this Project
Public SOLRAZOFileClass As SOLRAZOFile
Public Const gcAlignCameraOffsetX As Short = 2500
Public Const gcAlignCameraOffsetY As Short = 200
Public Const gcBoardSpacerOffset As Double = 800d
Public sCADReaderCodes As String
Public m_WorkstationDB As WorkstationDB
Public glblTitle As System.Windows.Forms.Label
Public gMinimumSpacing As Double

Public Sub Main()
	'Basic Error Handler
	On Error GoTo MainErr



	SOLRAZOFileClass = New SOLRAZOFile
	
	Dim strCad As String

	
	'Verify that plugin is called from inside of Workstation software
	strCad = Command()
	' Both brackets must be present. Otherwise the message is shown and End stops the process, so
	' nothing below runs without a workstation command line.
	If strCad <> "" And InStr(strCad, "[") > 0 And InStr(strCad, "]") > 0 Then
		' The codes keep their brackets. For a command line "[AB]C:\x", sCADReaderCodes is "[AB]"
		' and the board path is "C:\x". The first "[" and the first "]" are used.
		sCADReaderCodes = Mid(strCad, InStr(strCad, "["), InStr(strCad, "]") - InStr(strCad, "[") + 1)
		' Everything after the first "]" becomes the path, with no trimming.
		SOLRAZOFileClass.ExportBoardPath = Mid(strCad, InStr(strCad, "]") + 1)
	Else
		MsgBox("SOLRAZO Import must be run from inside of Dorrovel Workstation software! This program will exit.")
		End
	End If

    Dim strBoardDir As String = Environment.GetFolderPath(Environment.SpecialFolder.Personal)    '6.8 New (Must be set to default).
    ' The Personal folder may or may not end in a backslash, and this check avoids a doubled
    ' separator.
    If strBoardDir.Substring(strBoardDir.Length - 1) = "\" Then
        strBoardDir = strBoardDir & "Dorrovel\Boards"
    Else
        strBoardDir = strBoardDir & "\Dorrovel\Boards"
    End If
    SOLRAZOFileClass.ExportBoardCurrentPath = strBoardDir

    Dim strCadDir As String = Environment.GetFolderPath(Environment.SpecialFolder.Personal)        '6.9 new
    If strCadDir.Substring(strCadDir.Length - 1) = "\" Then
        strCadDir = strCadDir & "Dorrovel\CAD Files"
    Else
        strCadDir = strCadDir & "\Dorrovel\CAD Files"
    End If
    SOLRAZOFileClass.ExportCADPath = strCadDir

	' This needs ExportBoardPath, so it must stay after the command line is parsed.
	m_WorkstationDB = New WorkstationDB(SOLRAZOFileClass.ExportBoardPath)
	
	' Display Dialog
	frmWizard.DefInstance.ShowDialog()
	
	' Runs only after the modal wizard has been dismissed.
	frmWizard.DefInstance.Close()
    SOLRAZOFileClass = Nothing
	Exit Sub

	'------
MainErr: 
	' Any error in Main is shown and Main returns, so the wizard may never open.
	Call DisplayError("SOLRAZO IMPORT", "Main")
End Sub

''' <summary>
''' Reads Err.Number, so it must be called from an error handler while the error is still set.
''' </summary>
Public Sub DisplayError(ByRef sTitle As String, ByRef sMessage As String)
	'Display any error passed to procedure
	MsgBox("Error: " & sMessage & vbLf & "Error#: " & Err.Number & " - " & ErrorToString(Err.Number), MsgBoxStyle.OkOnly, sTitle)
End Sub

''' <summary>
''' Returns the text after the last backslash or slash, or the whole string when there is none. For
''' "C:\a\b.solrazo", the last "\" is at 5, so this returns Right(s, 10 - 5) = "b.solrazo".
''' </summary>
Public Function GetFileName(ByRef sPath As String) As String
	'Parses last part of file name
	'This is WIN COMMON file utilities
	'ONLY Works with last seperator supported PATH or FOLDER FILES
	
    Dim iToken As Short
    Dim iPosition As Short
    Dim iForward As Short
	
	iPosition = 0
    iToken = InStr(1, sPath, "/")
    Do Until iToken = 0
		iPosition = iToken + 1
        iToken = InStr(iPosition, sPath, "/")
	Loop 
	iForward = iPosition
	
	iPosition = 0
    iToken = InStr(1, sPath, "\")
    Do Until iToken = 0
		iPosition = iToken + 1
        iToken = InStr(iPosition, sPath, "\")
	Loop 
	iToken = iPosition
	
    GetFileName = Right(sPath, Len(sPath) - (System.Math.Max(iPosition, iForward) - 1))
End Function

''' <summary>
''' Unit names match in any case. An unknown source or target, or the same unit on both sides,
''' returns the input unrounded. Results round to 0 decimals for microns, 2 for mils, 3 for mm and 5
''' for inches. For example, 100 mils gives 2540 microns and 1 mm gives 39.37 mils.
''' </summary>
Public Function ConvertCoordnate(ByVal sSourceUOM As String, ByVal sResultUOM As String, ByVal dSourceCoordinate As Double) As Double
	
	'Converts a coordnate from the source unit of measure to the result unit of measure
	Dim lConvert As Double
    Dim lRound As Integer
	
	' Turn on error handling
    Try
	
	Select Case UCase(sSourceUOM)
		
		Case "MILS"
			Select Case UCase(sResultUOM)
				
				Case "MICRONS"
					lConvert = 25.4
					lRound = 0
				Case "MM"
					lConvert = 0.0254
					lRound = 3
				Case "INCHES"
					lConvert = 0.001
					lRound = 5
				Case Else
					lConvert = 0
			End Select
			
			' A zero factor marks a target this source cannot convert to.
			If lConvert = 0 Then
				ConvertCoordnate = dSourceCoordinate
			Else
				ConvertCoordnate = System.Math.Round(dSourceCoordinate * lConvert, lRound)
			End If
			
		Case "MICRONS"
			Select Case UCase(sResultUOM)
				
				Case "MILS"
					lConvert = 0.03937
					lRound = 2
				Case "MM"
					lConvert = 0.001
					lRound = 3
				Case "INCHES"
					lConvert = 0.00003937
					lRound = 5
				Case Else
					lConvert = 0
			End Select
			
			If lConvert = 0 Then
				ConvertCoordnate = dSourceCoordinate
			Else
				ConvertCoordnate = System.Math.Round(dSourceCoordinate * lConvert, lRound)
			End If
			
		Case "MM"
			Select Case UCase(sResultUOM)
				
				Case "MILS"
					lConvert = 39.37
					lRound = 2
				Case "MICRONS"
					lConvert = 1000
					lRound = 0
				Case "INCHES"
					lConvert = 0.03937
					lRound = 5
				Case Else
					lConvert = 0
			End Select
			
			If lConvert = 0 Then
				ConvertCoordnate = dSourceCoordinate
			Else
				ConvertCoordnate = System.Math.Round(dSourceCoordinate * lConvert, lRound)
			End If
			
		Case "INCHES"
			Select Case UCase(sResultUOM)
				
				Case "MILS"
					lConvert = 1000
					lRound = 2
				Case "MM"
					lConvert = 25.4
					lRound = 3
				Case "MICRONS"
					lConvert = 25400
					lRound = 0
				Case Else
					lConvert = 0
			End Select
			
			If lConvert = 0 Then
				ConvertCoordnate = dSourceCoordinate
			Else
				ConvertCoordnate = System.Math.Round(dSourceCoordinate * lConvert, lRound)
			End If
			
		Case Else
			lConvert = 0
			ConvertCoordnate = dSourceCoordinate
	End Select
	
    Catch ex As Exception
	' Any exception gives 0, not the input.
	ConvertCoordnate = "0"
    End Try
End Function
End Module
