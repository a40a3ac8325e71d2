' Loads the default settings for four ranges when the object is built. PreScanFile clears all
' record counts, alignment references, board collections and nets, then reads the file at FilePath
' one line at a time and hands each line to PreScanLine. Lines that fail are logged to the
' ResultsObject list, and scanning carries on so every bad line is reported. A summary of counts
' and alignment pins is appended at the end, and the result is False if any line failed or an
' error was raised.
Imports Scripting
Imports System.Windows.Forms
Imports Microsoft.VisualBasic.Compatibility

Partial Friend Class SOLRAZOFile

    ' SOLRAZO File Representation

    ' SOLRAZO File Object


    ' Run Variables

    Public Sub New()
        ' Each call passes a range number from 1 to 4 with that range's five settings.
        GetDefaultRange(1, gsRange1Name, gbRange1Enabled, glRange1Voltage, glRange1Resistance, glRange1Frequency)
        GetDefaultRange(2, gsRange2Name, gbRange2Enabled, glRange2Voltage, glRange2Resistance, glRange2Frequency)
        GetDefaultRange(3, gsRange3Name, gbRange3Enabled, glRange3Voltage, glRange3Resistance, glRange3Frequency)
        GetDefaultRange(4, gsRange4Name, gbRange4Enabled, glRange4Voltage, glRange4Resistance, glRange4Frequency)

        m_SequenceOrderNumber = 0
        m_TopComponentOrderNumber = 0
        m_BottomComponentOrderNumber = 0
    End Sub

    Public Function PreScanFile() As Boolean

        On Error GoTo ErrorHandler

        Dim Index As Integer
        Dim Result As Boolean
        Dim FSO As FileSystemObject
        Dim T As TextStream
        Dim Line As String
        Dim i As Integer

        ' Result records line failures, while the function value starts as True for the normal
        ' exit path.
        Result = True
        PreScanFile = True

        ResultsObject.Items.Clear()
        PinRecordCount = 0
        ViaRecordCount = 0
        ComponentRecordCount = 0
        BoardRecordCount = 0
        FiducialRecordCount = 0
        TestPointRecordCount = 0
        ProbeRecordCount = 0
        BottomSideFeatureCount = 0
        TopSideFeatureCount = 0
        BothSideFeatureCount = 0

        ExportTopAlign1RefDes = ""
        ExportTopAlign1Pin = ""
        ExportTopAlign2RefDes = ""
        ExportTopAlign2Pin = ""
        ExportBottomAlign1RefDes = ""
        ExportBottomAlign1Pin = ""
        ExportBottomAlign2RefDes = ""
        ExportBottomAlign2Pin = ""

        ' Removing the item at index Count, the last one, each pass empties the collection without
        ' shifting the remaining indexes.
        While BoardTypes.Count > 0
            BoardTypes.Remove(BoardTypes.Count)
        End While

        While Boards.Count > 0
            Boards.Remove(Boards.Count)
        End While

        Me.scNets.Clear()

        FSO = New FileSystemObjectClass

        ' The file is opened for reading as ASCII and is not created if missing. A missing file
        ' raises an error that jumps to ErrorHandler.
        T = FSO.OpenTextFile(FilePath, IOMode.ForReading, False, Tristate.TristateFalse)

        i = 0

        While Not T.AtEndOfStream
            ' Incrementing before the read makes line numbers 1-based, so the third line is
            ' reported as Line: 3.
            i = i + 1

            Line = T.ReadLine

            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

            If PreScanLine(Line, i) = False Then
                ResultsObject.Items.Add("ERROR: Line: " & i & "[" & Line & "]")
                Result = False
            End If

            ' DoEvents lets the form repaint and respond during long files.
            Application.DoEvents()

            System.Windows.Forms.Cursor.Current = Cursors.Default
        End While

        ResultsObject.Items.Add("PIN RECORDS: " & CStr(PinRecordCount))
        ResultsObject.Items.Add("VIA RECORDS: " & CStr(ViaRecordCount))
        ResultsObject.Items.Add("COMPONENT RECORDS: " & CStr(ComponentRecordCount))
        ResultsObject.Items.Add("BOARD RECORDS: " & CStr(BoardRecordCount))
        ResultsObject.Items.Add("FIDUCIAL RECORDS: " & CStr(FiducialRecordCount))
        ResultsObject.Items.Add("TESTPOINT RECORDS: " & CStr(TestPointRecordCount))
        ResultsObject.Items.Add("PROBE RECORDS: " & CStr(ProbeRecordCount))
        ResultsObject.Items.Add("TOP ALIGN 1: " & ExportTopAlign1RefDes & "." & ExportTopAlign1Pin)
        ResultsObject.Items.Add("TOP ALIGN 2: " & ExportTopAlign2RefDes & "." & ExportTopAlign2Pin)
        ResultsObject.Items.Add("BOTTOM ALIGN 1: " & ExportBottomAlign1RefDes & "." & ExportBottomAlign1Pin)
        ResultsObject.Items.Add("BOTTOM ALIGN 2: " & ExportBottomAlign2RefDes & "." & ExportBottomAlign2Pin)

        If Result = True Then
            ResultsObject.Items.Add("PreScan Complete!")
        Else
            ResultsObject.Items.Add("PreScan Complete **WITH ERRORS** !")
        End If

        ' Selecting the last entry scrolls the list to show the final status.
        ResultsObject.SelectedIndex = ResultsObject.Items.Count - 1

        ResultsObject.Refresh()

        T.Close()
        T = Nothing
        FSO = Nothing

        Return Result


ErrorHandler:
        DisplayError("SOLRAZO IMPORT", "SOLRAZO File Pre Scan File")
        ' T is still Nothing if the failure occurred before the file was opened.
        If Not T Is Nothing Then T.Close()
        Return False

    End Function

End Class
