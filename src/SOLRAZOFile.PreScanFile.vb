Option Strict Off
Option Explicit On

Partial Friend Class SOLRAZOFile
    ''' <summary>
    ''' Holds the nets gathered from the file; it is emptied at the start of every prescan, so nets
    ''' from an earlier scan never carry over.
    ''' </summary>
    Public scNets As New Collection 'LOCAL COLLECTION TO HOLD UNIQUE NETS THROUGHOUT THEIR COMPLETE FORM
    Dim m_SequenceOrderNumber As Integer = 0
    Dim m_TopComponentOrderNumber As Integer = 0
    Dim m_BottomComponentOrderNumber As Integer = 0
    Dim mvarNetNodeLimit As Integer = 2048

    ''' <summary>
    ''' Returns False when a line fails to prescan or a runtime error jumps to errout.
    ''' </summary>
    Public Function PreScanFile() As Boolean
        ' Any error, including a failed file open or a failure inside the loop, goes straight to
        ' errout.
        On Error GoTo errout

        Dim strLine As String
        Dim intLineCount As Integer
        Dim blnErr As Boolean
        Dim objFileOpen As Scripting.TextStream = Nothing 'HANDLE FOR FILE.

        'IF NO ERROR OCCURS IN PROCEDURE RETURN
        'A True.
        PreScanFile = True

        'INITIALIZE ERROR FLAG.
        blnErr = True
        With Me
            'TRUE IF NO ERRORS OCCUR IN FILE PRESCAN.
            PreScanFile = True
            'INDICATE RESULTS.
            .ResultsObject.Items.Clear()
            'INITIALIZE THE RECORD COUNTERS.
            .PinRecordCount = 0
            .ViaRecordCount = 0
            .ComponentRecordCount = 0
            .BoardRecordCount = 0
            .FiducialRecordCount = 0
            .TestPointRecordCount = 0
            .ProbeRecordCount = 0
            .BottomSideFeatureCount = 0
            .TopSideFeatureCount = 0
            .BothSideFeatureCount = 0
            'RESET ALL OF THE ALIGN PIN VARIABLES AS A SAFETY MEASURE.
            .ExportTopAlign1RefDes = ""
            ' The align fields are cleared so that a file with no align records shows "TOP ALIGN
            ' 1: ." in the summary, an empty RefDes and Pin joined by the dot.
            .ExportTopAlign1Pin = ""
            .ExportTopAlign2RefDes = ""
            .ExportTopAlign2Pin = ""
            .ExportBottomAlign1RefDes = ""
            .ExportBottomAlign1Pin = ""
            .ExportBottomAlign2RefDes = ""
            .ExportBottomAlign2Pin = ""

            'CLEAR OUT THE BOARD COLLECTIONS.
            Do Until .BoardTypes.Count = 0
                ' Removes the last item each pass, so the 1-based Collection never reindexes. An
                ' empty collection skips the loop.
                .BoardTypes.Remove(.BoardTypes.Count)
            Loop
            Do Until .Boards.Count = 0
                .Boards.Remove(.Boards.Count)
            Loop

            'CLEAR OUT THE NET COLLECTION CURRENTLY STORED HERE.
            scNets.Clear()

            'START COMPLETE PARSE OF FILE.
            Dim objFileSystemObj As New Scripting.FileSystemObject 'New File System Object
            ' The file is opened read-only with create set to False, so a missing path raises an
            ' error. TristateFalse reads it as ASCII.
            'LET OPEN FILE OPERATIONS BEGIN.
            'SET HANDLE TO THE FILE AND OPEN THE SOURCE FILE.
            objFileOpen = objFileSystemObj.OpenTextFile(.FilePath, Scripting.IOMode.ForReading, False, Scripting.Tristate.TristateFalse)
            'INITIALIZE THE LINE NUMBER VALUE TO ZERO FOR THIS FILE.
            intLineCount = 0
            m_TopAlign1Set = False
            m_TopAlign2Set = False
            m_BottomAlign1Set = False
            m_BottomAlign2Set = False

            ' Line numbers start at 1 because the count is raised before each ReadLine. For
            ' example, the third line read is reported as "ERROR: Line: 3[...]".
            Do While objFileOpen.AtEndOfStream <> True
                'INCREMENT THE LINE NUMBER VALUE AS we now start to read each available line
                'LINE NUMBER VALUE.
                intLineCount = intLineCount + 1
                'READ UNPARSED LINE FROM SOURCE FILE.
                strLine = objFileOpen.ReadLine
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

                ' A line that PreScanLine rejects is listed with its number and raw text in
                ' brackets, and scanning goes on with the next line.
                If PreScanLine(strLine, intLineCount) = False Then
                    .ResultsObject.Items.Add("ERROR: Line: " & intLineCount & "[" & strLine & "]")
                    ' blnErr starts True and becomes False once any line fails. It never goes back
                    ' to True, so one bad line marks the whole scan.
                    blnErr = False
                End If
                ' DoEvents lets the form repaint and stay responsive during a long file. The
                ' cursor is then reset for each line.
                System.Windows.Forms.Application.DoEvents()
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            Loop
            m_TopAlign1Set = False
            m_BottomAlign1Set = False
            ' The totals are added after any error lines, so error lines always appear above the
            ' summary.
            .ResultsObject.Items.Add("PIN RECORDS: " & .PinRecordCount)
            .ResultsObject.Items.Add("VIA RECORDS: " & .ViaRecordCount)
            .ResultsObject.Items.Add("COMPONENT RECORDS: " & .ComponentRecordCount)
            .ResultsObject.Items.Add("BOARD RECORDS: " & .BoardRecordCount)
            .ResultsObject.Items.Add("FIDUCIAL RECORDS: " & .FiducialRecordCount)
            .ResultsObject.Items.Add("TESTPOINT RECORDS: " & .TestPointRecordCount)
            .ResultsObject.Items.Add("PROBE RECORDS: " & .ProbeRecordCount)
            .ResultsObject.Items.Add("TOP ALIGN 1: " & .ExportTopAlign1RefDes & "." & .ExportTopAlign1Pin)
            .ResultsObject.Items.Add("TOP ALIGN 2: " & .ExportTopAlign2RefDes & "." & .ExportTopAlign2Pin)
            .ResultsObject.Items.Add("BOTTOM ALIGN 1: " & .ExportBottomAlign1RefDes & "." & .ExportBottomAlign1Pin)
            .ResultsObject.Items.Add("BOTTOM ALIGN 2: " & .ExportBottomAlign2RefDes & "." & .ExportBottomAlign2Pin)
            'INDICATE RESULTS.
            If blnErr = True Then
                .ResultsObject.Items.Add("PreScan Complete!")
            Else
                .ResultsObject.Items.Add("PreScan Complete **WITH ERRORS** !")
            End If
            'NEXT ITEM TO BE REVEALED.
            .ResultsObject.SelectedIndex = .ResultsObject.Items.Count - 1
            ' Selecting the last item scrolls the list to the final status message before it is
            ' repainted.
            .ResultsObject.Refresh()

            'CLOSE THE FILE
            objFileOpen.Close()
            ' Releases the scripting objects once the stream is closed.
            objFileOpen = Nothing
            objFileSystemObj = Nothing
        End With
        Return blnErr
' The error path shows one message for the whole prescan and returns False. Counts and list
' entries made before the error stay as they were.
errout:
        DisplayError("SOLRAZO IMPORT", "SOLRAZO File Pre Scan File")
        If objFileOpen IsNot Nothing Then objFileOpen.Close()
        Return False
    End Function
End Class
