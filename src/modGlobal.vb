Option Strict Off
Option Explicit On

Imports HWVDBDatabase
Imports System.IO
Imports System.Globalization
''' <summary>
''' Main is the entry point. It stores the database path from the command line and builds the Boards
''' and CAD Files folder paths under the user's Documents folder. It then opens the database and
''' shows the wizard modally. DisplayError is the error display that the collection classes call
''' from their On Error handlers.
''' </summary>
Module modGlobal
    ''' <summary>
    ''' Main fills its ExportBoardPath, ExportBoardCurrentPath and ExportCADPath before the wizard
    ''' opens, and sets it to Nothing once the wizard returns.
    ''' </summary>
    Public SOLRAZOFileClass As SOLRAZOFile 'the instance of SOLRAZOFile
    'alignment camera offset from translate line
    Public Const gcAlignCameraOffsetX As Short = 2500 '0.100"
    Public Const gcAlignCameraOffsetY As Short = 200
    Public Const gcBoardSpacerOffset As Double = 800 '32 mils
    ''' <summary>
    ''' Main creates this and opens it with the command-line path before the wizard is shown.
    ''' </summary>
    Public m_WorkstationDB As WorkstationDB
    Public glblTitle As Label


    'grid spacing indicator
    Public gMinimumSpacing As Double 'board design tolerance

    Public Sub Main()

        Try
            ' Created first, so the command-line path and folder paths below have an object to be
            ' stored on.
            SOLRAZOFileClass = New SOLRAZOFile
            'Store Command Line information for later use
            Dim strCommand As String
            ' Command() returns the whole argument text after the program name. That same text is
            ' later passed to OpenDatabase.
            strCommand = Command()
            Dim strDefaultDir As String
            ' An empty command line ends the process through End, so none of the setup below runs.
            If strCommand <> "" Then
                'store command line information for export file path
                SOLRAZOFileClass.ExportBoardPath = strCommand
            Else
                'zz shut down if this app was run from outside of Workstation
                MsgBox("SOLRAZO Import must be run from inside of Dorrovel Workstation software! This program will exit.")
                End
            End If

            ' The trailing-backslash test makes sure exactly one separator joins the subfolder,
            ' e.g. C:\Users\x\Documents becomes C:\Users\x\Documents\Dorrovel\Boards. Only the path
            ' string is built; no folder is created here.
            strDefaultDir = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
            'set default folder location for export file storage
            If strDefaultDir.Substring(strDefaultDir.Length - 1) = "\" Then
                'Append remainder of path
                strDefaultDir += "Dorrovel\Boards"
            Else
                strDefaultDir += "\Dorrovel\Boards"
            End If
            SOLRAZOFileClass.ExportBoardCurrentPath = strDefaultDir

            'set cad and user folders paths
            strDefaultDir = Environment.GetFolderPath(Environment.SpecialFolder.Personal)

            If strDefaultDir.Substring(strDefaultDir.Length - 1) = "\" Then
                'Append remainder of path
                strDefaultDir += "Dorrovel\CAD Files"
            Else
                strDefaultDir += "\Dorrovel\CAD Files"
            End If
            ' Built with the same joining rule as the Boards path.
            SOLRAZOFileClass.ExportCADPath = strDefaultDir
            'create database object

            m_WorkstationDB = New WorkstationDB

            If Not m_WorkstationDB Is Nothing Then
                'open worskstation database
                'modify command line to create output file for this project
                m_WorkstationDB.OpenDatabase(SOLRAZOFileClass.ExportBoardPath)

                'Display Input Wizard for user
                frmWizard.ShowDialog()
                'close wizard
                frmWizard.Close()

            Else
                DisplayError("SOLRAZO IMPORT", "Unable to create open " & SOLRAZOFileClass.ExportBoardPath)
            End If

            'Clean up SOLRAZOFileClass
            SOLRAZOFileClass = Nothing

        Catch ex As Exception
            ' Any exception from setup, from opening the database or from the wizard lands here.
            ' The message and stack trace are shown, and then Main returns.
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, "Main")
        End Try
    End Sub
    ''' <summary>
    ''' Called from On Error handlers, where Err.Number is still set, so the number and its
    ''' ErrorToString text are appended to the message. With no pending error only the message is
    ''' shown. sTitle becomes the caption.
    ''' </summary>
    Public Sub DisplayError(ByRef sTitle As String, ByRef sMessage As String)
        'standard sub to display errors

        If Err.Number <> 0 Then
            MsgBox("Error: " & sMessage & vbLf & "Error#: " & Err.Number & " - " & ErrorToString(Err.Number), , sTitle)
        Else
            MsgBox("Error: " & sMessage, , sTitle)
        End If
    End Sub
    ''' <summary>
    ''' Returns the text after the last backslash or slash, whichever comes later, or the whole path
    ''' when it contains neither.
    ''' </summary>
    Public Function GetFileName(ByRef sPath As String) As String
        'takes everything after the last \ or / in the path

        Dim iLUBackSlash, iLUForwardSlash, iBS, iFS As Short
        iLUForwardSlash = 0
        iFS = InStr(1, sPath, "/")
        Do Until iFS <= 0
            iLUForwardSlash = iFS + 1
            iFS = InStr(iLUForwardSlash, sPath, "/")
        Loop
        iFS = iLUForwardSlash

        ' After the loop iLUBackSlash is one past the last backslash (1-based), or 0 when there is
        ' none.
        iLUBackSlash = 0
        iBS = InStr(1, sPath, "\")
        Do Until iBS <= 0
            iLUBackSlash = iBS + 1
            iBS = InStr(iLUBackSlash, sPath, "\")
        Loop
        iBS = iLUBackSlash

        ' Example: C:\a\b.solrazo has length 10 and its last backslash at 5, so iLUBackSlash is 6 and
        ' Right takes 10 - 5 = 5 characters, giving b.solrazo. With no separator, Right asks for Len +
        ' 1 characters and returns the whole string.
        GetFileName = Right(sPath, Len(sPath) - (System.Math.Max(iLUBackSlash, iLUForwardSlash) - 1))
    End Function
    ''' <summary>
    ''' Converts one coordinate between MILS, MICRONS, MM and INCHES, ignoring case. It multiplies
    ''' by a fixed factor and rounds to a precision set by the target unit: 0 places for microns, 2
    ''' for mils, 3 for mm, 5 for inches.
    ''' </summary>
    Public Function ConvertCoordnate(ByVal sSourceUOM As String, ByVal sResultUOM As String, ByVal dSourceCoordinate As Double) As Double

        'this sub multiplies the source coordinate according to the source uom and result uom given.

        Try

            Dim dUnitConversion As Double
            Dim iDecimalPlaces As Integer

            ' An unknown source or target unit, or a target equal to the source, leaves
            ' dUnitConversion at 0. That signals the input is returned unchanged and unrounded.
            Select Case UCase(sSourceUOM)
                Case "MILS"
                    Select Case UCase(sResultUOM)
                        Case "MICRONS"
                            dUnitConversion = 25.4
                            iDecimalPlaces = 0
                        Case "MM"
                            dUnitConversion = 0.0254
                            iDecimalPlaces = 3
                        Case "INCHES"
                            dUnitConversion = 0.001
                            iDecimalPlaces = 5
                        Case Else
                            dUnitConversion = 0
                    End Select
                    If dUnitConversion = 0 Then
                        ConvertCoordnate = dSourceCoordinate
                    Else
                        ' Example: 100 mils to MM is 100 * 0.0254 = 2.54, kept to 3 decimals. 123
                        ' mils to MICRONS is 3124.2, rounded to 3124. Math.Round rounds exact
                        ' halves to the even neighbour.
                        ConvertCoordnate = System.Math.Round(dSourceCoordinate * dUnitConversion, iDecimalPlaces)
                    End If
                Case "MICRONS"
                    Select Case UCase(sResultUOM)
                        Case "MILS"
                            ' 1000 microns gives 1000 * 0.03937 = 39.37 mils.
                            dUnitConversion = 0.03937
                            iDecimalPlaces = 2
                        Case "MM"
                            dUnitConversion = 0.001
                            iDecimalPlaces = 3
                        Case "INCHES"
                            dUnitConversion = 0.00003937
                            iDecimalPlaces = 5
                        Case Else
                            dUnitConversion = 0
                    End Select
                    If dUnitConversion = 0 Then
                        ConvertCoordnate = dSourceCoordinate
                    Else
                        ConvertCoordnate = System.Math.Round(dSourceCoordinate * dUnitConversion, iDecimalPlaces)
                    End If
                Case "MM"
                    Select Case UCase(sResultUOM)
                        Case "MILS"
                            dUnitConversion = 39.37
                            iDecimalPlaces = 2
                        Case "MICRONS"
                            dUnitConversion = 1000
                            iDecimalPlaces = 0
                        Case "INCHES"
                            dUnitConversion = 0.03937
                            iDecimalPlaces = 5
                        Case Else
                            dUnitConversion = 0
                    End Select
                    If dUnitConversion = 0 Then
                        ConvertCoordnate = dSourceCoordinate
                    Else
                        ConvertCoordnate = System.Math.Round(dSourceCoordinate * dUnitConversion, iDecimalPlaces)
                    End If
                Case "INCHES"
                    Select Case UCase(sResultUOM)
                        Case "MILS"
                            dUnitConversion = 1000
                            iDecimalPlaces = 2
                        Case "MM"
                            dUnitConversion = 25.4
                            iDecimalPlaces = 3
                        Case "MICRONS"
                            dUnitConversion = 25400
                            iDecimalPlaces = 0
                        Case Else
                            dUnitConversion = 0
                    End Select
                    If dUnitConversion = 0 Then
                        ConvertCoordnate = dSourceCoordinate
                    Else
                        ConvertCoordnate = System.Math.Round(dSourceCoordinate * dUnitConversion, iDecimalPlaces)
                    End If

                Case Else
                    dUnitConversion = 0
                    ConvertCoordnate = dSourceCoordinate
            End Select

            ' The matching branch has already assigned the result, so leaving here returns it.
            Exit Function

        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, "Convert Coordinate")
            Return 0
        End Try
    End Function
    'Convert the string to double
    Public Function StringToDouble(ByVal sString As String) As Double
        ' The invariant culture makes a dot the decimal separator whatever the machine's regional
        ' settings. Text that fails to parse or overflows gives 0, which cannot be told apart from
        ' a real zero.
        Try
            Return Convert.ToDouble(sString, CultureInfo.InvariantCulture)
        Catch ex As Exception
        End Try
        Return 0
    End Function

End Module
