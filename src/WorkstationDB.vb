Imports Microsoft.Win32

''' <summary>
''' Wraps one open HWDatabase connection and keeps a DataTable and editable DataView per loaded
''' table (Boards, Sequences, Components, Pins, Ranges); the Add methods insert rows through the
''' connection, and only Sequences and Components are reloaded afterwards by the methods that need
''' fresh data.
''' </summary>
Public Class WorkstationDB
    Private m_DatabaseName As String
    Private m_DataSet As DataSet
    Private m_BoardDataTable As DataTable
    Private m_BoardDataView As DataView
    Private m_SequenceDataTable As DataTable
    Private m_SequenceDataView As DataView
    Private m_ComponentDataTable As DataTable
    Private m_ComponentDataView As DataView
    Private m_PinDataTable As DataTable
    Private m_PinDataView As DataView
    Private m_RangeDataTable As DataTable
    Private m_RangeDataView As DataView
    Private m_TableName As String
    Private m_Name As String
    Private m_ID As String
    Private m_bDatabaseCreated As Boolean = False
    ''' <summary>
    ''' Holds the status of the most recent database call made by SetCCFile, the Add methods,
    ''' GetNetID, SetNetNumberOfPins and GetColumnCount, so a caller that only got False or -1 can
    ''' ask GetDatabaseErrorMessage for the text.
    ''' </summary>
    Private m_LastDatabaseError As HWVDBDatabase.HWDatabase.enumErrorCode
    ''' <summary>
    ''' After a successful OpenDatabase, m_DatabaseObject refers to this same HWDatabase instance,
    ''' exposed as a late-bound Object.
    ''' </summary>
    Public m_Database As HWVDBDatabase.HWDatabase
    Public m_DatabaseObject As Object
    ''' <summary>
    ''' Requires a prior OpenDatabase that created m_Database; it translates whatever status was
    ''' last stored, which is Success after SetCCFile was given an empty path or caught an
    ''' exception.
    ''' </summary>
    Public Function GetDatabaseErrorMessage() As String
        GetDatabaseErrorMessage = m_Database.ErrorMessage(m_LastDatabaseError)
    End Function

    ''' <summary>
    ''' Must be called before any other database method, because every other method uses m_Database
    ''' or the cached tables it fills; it returns True only when the file opens and all five SELECTs
    ''' succeed, loading them in the order Boards, Sequences, Components, Pins, Ranges.
    ''' </summary>
    Public Function OpenDatabase(ByVal DbName As String) As Boolean
        Dim myError As HWVDBDatabase.HWDatabase.enumErrorCode
        Dim mySQL As String
        Try
            m_DatabaseName = DbName
            m_Database = New HWVDBDatabase.HWDatabase
            If m_Database Is Nothing Then
                Return False
            End If

            ' A failed Open returns False with no message box, so the caller must report it, for
            ' example through ErrorMessage.
            myError = m_Database.Open(m_DatabaseName)
            If myError <> HWVDBDatabase.HWDatabase.enumErrorCode.Success Then
                Return False
            End If

            m_DatabaseObject = m_Database

            m_DataSet = New DataSet
            If m_DataSet Is Nothing Then
                Return False
            End If

            ' The first row of this table is treated as the current board: GetUOM reads its eighth
            ' column and SetCCFile takes its BoardId.
            mySQL = "SELECT * FROM Boards"
            m_BoardDataTable = New DataTable("Boards")
            myError = m_Database.ExecuteQuery(mySQL, m_BoardDataTable)
            If myError = HWVDBDatabase.HWDatabase.enumErrorCode.Success Then
                ' The views are built over the freshly filled tables and allow add, delete and
                ' edit, so bound controls can change rows; changes are not written back by this
                ' class except through the Add and Update calls below.
                m_BoardDataView = New DataView(m_BoardDataTable)
                m_BoardDataView.AllowNew = True
                m_BoardDataView.AllowDelete = True
                m_BoardDataView.AllowEdit = True
            Else
                ' A failed query shows the error text and then the SQL in two separate boxes and
                ' stops, so tables loaded before it stay filled while later ones keep their
                ' previous values.
                MsgBox("Database Error:" & vbCrLf & m_Database.ErrorMessage(myError), MsgBoxStyle.OkOnly, "Set Data Table")
                MsgBox("SQL: " & mySQL, MsgBoxStyle.OkOnly)
                Return False
            End If

            mySQL = "select * from Sequences"
            m_SequenceDataTable = New DataTable("Sequences")
            myError = m_Database.ExecuteQuery(mySQL, m_SequenceDataTable)
            If myError = HWVDBDatabase.HWDatabase.enumErrorCode.Success Then
                m_SequenceDataView = New DataView(m_SequenceDataTable)
                m_SequenceDataView.AllowNew = True
                m_SequenceDataView.AllowDelete = True
                m_SequenceDataView.AllowEdit = True
            Else
                MsgBox("Database Error:" & vbCrLf & m_Database.ErrorMessage(myError), MsgBoxStyle.OkOnly, "Set Data Table")
                MsgBox("SQL: " & mySQL, MsgBoxStyle.OkOnly)
                Return False
            End If

            mySQL = "select * from Components"
            m_ComponentDataTable = New DataTable("Components")
            myError = m_Database.ExecuteQuery(mySQL, m_ComponentDataTable)
            If myError = HWVDBDatabase.HWDatabase.enumErrorCode.Success Then
                m_ComponentDataView = New DataView(m_ComponentDataTable)
                m_ComponentDataView.AllowNew = True
                m_ComponentDataView.AllowDelete = True
                m_ComponentDataView.AllowEdit = True
            Else
                MsgBox("Database Error:" & vbCrLf & m_Database.ErrorMessage(myError), MsgBoxStyle.OkOnly, "Set Data Table")
                MsgBox("SQL: " & mySQL, MsgBoxStyle.OkOnly)
                Return False
            End If

            mySQL = "select * from Pins"
            m_PinDataTable = New DataTable("Pins")
            myError = m_Database.ExecuteQuery(mySQL, m_PinDataTable)
            If myError = HWVDBDatabase.HWDatabase.enumErrorCode.Success Then
                m_PinDataView = New DataView(m_PinDataTable)
                m_PinDataView.AllowNew = True
                m_PinDataView.AllowDelete = True
                m_PinDataView.AllowEdit = True
            Else
                MsgBox("Database Error:" & vbCrLf & m_Database.ErrorMessage(myError), MsgBoxStyle.OkOnly, "Set Data Table")
                MsgBox("SQL: " & mySQL, MsgBoxStyle.OkOnly)
                Return False
            End If

            mySQL = "select * from Ranges"
            m_RangeDataTable = New DataTable("Ranges")
            myError = m_Database.ExecuteQuery(mySQL, m_RangeDataTable)
            If myError = HWVDBDatabase.HWDatabase.enumErrorCode.Success Then
                m_RangeDataView = New DataView(m_RangeDataTable)
                m_RangeDataView.AllowNew = True
                m_RangeDataView.AllowDelete = True
                m_RangeDataView.AllowEdit = True
            Else
                MsgBox("Database Error:" & vbCrLf & m_Database.ErrorMessage(myError), MsgBoxStyle.OkOnly, "Set Data Table")
                MsgBox("SQL: " & mySQL, MsgBoxStyle.OkOnly)
                Return False
            End If

            Return True

        Catch ex As Exception
            ' Any exception while opening shows the message with the database name and stack
            ' trace, then disposes the connection and clears every cached table and view, so later
            ' calls see Nothing rather than half-loaded state.
            MsgBox(ex.Message & vbCrLf & m_DatabaseName & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, m_TableName & " - Open Database")
            If Not m_Database Is Nothing Then
                m_Database.Dispose()
                m_Database = Nothing
            End If
            m_DataSet = Nothing
            m_BoardDataTable = Nothing
            m_BoardDataView = Nothing
            m_SequenceDataTable = Nothing
            m_SequenceDataView = Nothing
            m_ComponentDataTable = Nothing
            m_ComponentDataView = Nothing
            m_PinDataTable = Nothing
            m_PinDataView = Nothing
            m_RangeDataTable = Nothing
            m_RangeDataView = Nothing
            m_bDatabaseCreated = False
        End Try
        Return False
    End Function
    ' =====================================================
    Public Function GetUOM() As String
        ' ===================================================
        GetUOM = CType(m_BoardDataView.Table.Rows(0).Item(7), String)
    End Function
    ' =====================================================
    Public Function SetCCFile(ByVal sFilePath As String) As Boolean
        ' ===================================================
        Dim myRow As DataRow
        Dim myTable As DataTable
        Dim oFile() As Byte
        Dim myReader As System.IO.BinaryReader
        Dim myValues() As Object
        Dim myError As HWVDBDatabase.HWDatabase.enumErrorCode
        Dim myId As Integer
        Dim mySQL As String
        Dim iChangedRecords As Integer
        Try
            ' An empty path is reported as False while the stored status is reset to Success,
            ' letting callers tell "no file given" apart from a database failure.
            If sFilePath = "" Then
                m_LastDatabaseError = HWVDBDatabase.HWDatabase.enumErrorCode.Success
                Return False
            End If
            ' The whole file is read into one byte array; the CInt conversion means a stream
            ' longer than Integer.MaxValue bytes throws and ends in the Catch below.
            myReader = New System.IO.BinaryReader(System.IO.File.OpenRead(sFilePath))
            oFile = myReader.ReadBytes(CInt(myReader.BaseStream.Length))
            myReader.Close()
            ' Uses the first Boards row loaded by OpenDatabase; if that table has no rows, Rows(0)
            ' throws and the method returns False through the Catch.
            myRow = m_BoardDataTable.Rows(0)
            If myRow Is Nothing Then
                Return False
            End If
            myTable = New DataTable("BoardCCFiles")
            ' BoardId comes from the stored row, not from the caller, so the file is always
            ' attached to the first board.
            mySQL = "SELECT * FROM BoardCCFiles WHERE BoardId = " + myRow.Item("BoardId").ToString()
            m_Database.ExecuteQuery(mySQL, myTable)
            If Not myTable Is Nothing Then
                ' Exactly one existing row means replace its FileData in place, keyed by the
                ' FileId in column 0; zero or several matching rows fall to the insert branch,
                ' adding another record.
                If myTable.Rows.Count = 1 Then
                    myTable.Rows(0).Item("BoardId") = myRow.Item("BoardId")
                    myTable.Rows(0).Item("FileData") = oFile
                    myValues = myTable.Rows(0).ItemArray
                    myError = m_Database.UpdateRecord("BoardCCFiles", myValues, myValues(0).ToString, "FileId", iChangedRecords)
                Else
                    ' The value array is sized to the table's column count and left as Nothing
                    ' except column 1 (BoardId) and column 2 (file bytes); column 0, FileId, is
                    ' filled by AddRecord, which returns the new key in myId.
                    ReDim myValues(myTable.Columns.Count - 1)
                    myTable.NewRow()
                    myValues(1) = myRow.Item("BoardId")
                    myValues(2) = oFile
                    myError = m_Database.AddRecord("BoardCCFiles", "FileId", myValues, myId)
                End If
            End If
            ' Any non-Success status from the add or update is kept in m_LastDatabaseError and
            ' reported as False.
            If myError <> HWVDBDatabase.HWDatabase.enumErrorCode.Success Then
                m_LastDatabaseError = myError
                Return False
            Else
                Return True
            End If
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & m_DatabaseName & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, m_TableName & " - Set CC File")
        End Try
        ' Reached only after an exception; the stored status is reset to Success, so the message
        ' box shown in the Catch is the only trace of the failure.
        m_LastDatabaseError = HWVDBDatabase.HWDatabase.enumErrorCode.Success
        Return False
    End Function

    ''' <summary>
    ''' Inserts one Sequences row whose values in v follow the table's column order, returns the new
    ''' SeqId through iNewId, then reloads the whole Sequences table and view so
    ''' GetNextSequenceOrderNumber sees the added row.
    ''' </summary>
    Public Function AddSequence(ByVal v() As Object, ByRef iNewId As Integer) As Integer
        ' =================================================================================
        Dim mySQL As String
        Try
            m_LastDatabaseError = m_Database.AddRecord("Sequences", "SeqId", v, iNewId)
            ' A failed insert is returned as it is, without the reload.
            If m_LastDatabaseError <> HWVDBDatabase.HWDatabase.enumErrorCode.Success Then Return m_LastDatabaseError
            mySQL = "select * from Sequences"
            m_SequenceDataTable = New DataTable("Sequences")
            m_LastDatabaseError = m_Database.ExecuteQuery(mySQL, m_SequenceDataTable)
            If m_LastDatabaseError = HWVDBDatabase.HWDatabase.enumErrorCode.Success Then
                m_SequenceDataView = New DataView(m_SequenceDataTable)
                m_SequenceDataView.AllowNew = True
                m_SequenceDataView.AllowDelete = True
                m_SequenceDataView.AllowEdit = True
            End If
            Return m_LastDatabaseError
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & m_DatabaseName & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, m_TableName & " - Add Sequence Data Row")
        End Try
        ' -1 is returned only when an exception was caught; otherwise the Integer value of the
        ' status enum is returned.
        Return -1
    End Function

    ''' <summary>
    ''' Inserts one SequenceInstructions row from v, in column order, and returns the generated
    ''' InstId through iNewId; the cached tables are not refreshed.
    ''' </summary>
    Public Function AddSequenceInstructions(ByVal v() As Object, ByRef iNewId As Integer) As Integer
        ' =================================================================================
        Try
            ' The status is both stored and returned as an Integer, which ErrorMessage can turn
            ' back into text.
            m_LastDatabaseError = m_Database.AddRecord("SequenceInstructions", "InstId", v, iNewId)
            Return m_LastDatabaseError
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & m_DatabaseName & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, m_TableName & " - Add Sequence Instructions Data Row")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Same pattern for SequenceAlignments, keyed by AlignId; an exception shows a message box and
    ''' gives -1.
    ''' </summary>
    Public Function AddSequenceAlignment(ByVal v() As Object, ByRef iNewId As Integer) As Integer
        ' =================================================================================
        Try
            m_LastDatabaseError = m_Database.AddRecord("SequenceAlignments", "AlignId", v, iNewId)
            Return m_LastDatabaseError
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & m_DatabaseName & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, m_TableName & " - Add Sequence Alignment Data Row")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Inserts a Components row keyed by CompNetId; the cached Components table stays stale until
    ''' SetNetNumberOfPins reloads it.
    ''' </summary>
    Public Function AddComponent(ByVal v() As Object, ByRef iNewId As Integer) As Integer
        ' =================================================================================
        Try
            m_LastDatabaseError = m_Database.AddRecord("Components", "CompNetId", v, iNewId)
            Return m_LastDatabaseError
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & m_DatabaseName & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, m_TableName & " - Add Component/Net Data Row")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Adds one Pins row keyed by PinId, with iNewId receiving the new key; the cached Pins table
    ''' is not reloaded.
    ''' </summary>
    Public Function AddPin(ByVal v() As Object, ByRef iNewId As Integer) As Integer
        ' =================================================================================
        Try
            m_LastDatabaseError = m_Database.AddRecord("Pins", "PinId", v, iNewId)
            Return m_LastDatabaseError
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & m_DatabaseName & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, m_TableName & " - Add Pin Data Row")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Adds one Ranges row keyed by RangeId; GetColumnCount("Ranges") gives the length v must have.
    ''' </summary>
    Public Function AddRange(ByVal v() As Object, ByRef iNewId As Integer) As Integer
        ' =================================================================================
        Try
            m_LastDatabaseError = m_Database.AddRecord("Ranges", "RangeId", v, iNewId)
            Return m_LastDatabaseError
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & m_DatabaseName & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, m_TableName & " - Add Range Data Row")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Reads one named value from the per-user workstation settings key, giving "" when the subkey
    ''' or the value does not exist or an exception is caught.
    ''' </summary>
    Public Function GetRegistrySetting(ByVal sKey As String, ByVal sValue As String) As String
        ' ===================================================================================
        Dim TorlaRioKey As RegistryKey
        Dim TorlaRioSubKey As RegistryKey
        Dim myReturn As String
        Dim mySettings As RegistryKey
        Dim m_Path As String

        ' ==== Get {Computer}\HKEY_CURRENT_USER\Software Key
        TorlaRioKey = Registry.CurrentUser
        ' This open happens before the Try, so an exception here, such as a security exception,
        ' propagates to the caller instead of showing a message box.
        TorlaRioSubKey = TorlaRioKey.OpenSubKey("Software", True)
        Try
            ' ==== Get the workstation settings key
            m_Path = "Dorrovel\Workstation 4.3\"
            ' sKey is appended after the trailing backslash, so a sKey of "Import" reads the
            ' "Import" subkey under the fixed workstation path; an empty sKey reads the
            ' workstation key itself.
            m_Path += sKey
            ' This subkey is opened read-only, which is all GetValue needs.
            mySettings = TorlaRioSubKey.OpenSubKey(m_Path)
            If mySettings Is Nothing Then
                Return ""
            End If
            ' ==== Get value
            myReturn = CType(mySettings.GetValue(sValue), String)
            ' GetValue returns Nothing for a missing value name, which is mapped to "" so callers
            ' never get Nothing.
            If myReturn Is Nothing Then
                myReturn = ""
            End If
            Return myReturn
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & m_DatabaseName & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, m_TableName & " - Get Registry Settings")
        Finally
            If mySettings IsNot Nothing Then mySettings.Close()
            If TorlaRioSubKey IsNot Nothing Then TorlaRioSubKey.Close()
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Writes a string value under the same per-user workstation path; the subkey is opened
    ''' writable but never created, so if it does not exist the call silently does nothing.
    ''' </summary>
    Public Sub SetRegistrySetting(ByVal sKey As String, ByVal sName As String, ByVal sValue As String)
        ' ===============================================================================================
        Dim TorlaRioKey As RegistryKey
        Dim TorlaRioSubKey As RegistryKey
        Dim mySettings As RegistryKey
        Dim m_Path As String

        ' ==== Get {Computer}\HKEY_CURRENT_USER\Software Key
        TorlaRioKey = Registry.CurrentUser
        ' Like GetRegistrySetting, the Software key is opened outside the Try, so failures here
        ' reach the caller.
        TorlaRioSubKey = TorlaRioKey.OpenSubKey("Software", True)
        Try
            ' ==== Get the workstation settings key
            m_Path = "Dorrovel\Workstation 4.3\"
            m_Path += sKey
            mySettings = TorlaRioSubKey.OpenSubKey(m_Path, True)
            If mySettings Is Nothing Then
                Exit Sub
            End If
            ' ==== Set value
            mySettings.SetValue(sName, sValue)
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & m_DatabaseName & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, m_TableName & " - Set Registry Settings")
        Finally
            If mySettings IsNot Nothing Then mySettings.Close()
            If TorlaRioSubKey IsNot Nothing Then TorlaRioSubKey.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Looks up a component or net by exact name within one sequence and returns the first column
    ''' of the matching row as a string.
    ''' </summary>
    Public Function GetNetID(ByVal sSequenceID As String, ByVal sNetName As String) As String
        ' ====================================================================================
        Dim mySQL As String
        Dim NetId As String = "-1"
        Dim myDR As DataRow = Nothing
        Dim myDT As DataTable = Nothing
        Try
            ' Single quotes in the net name are doubled so a name such as O'Brien stays inside the
            ' SQL string literal.
            mySQL = "select * from Components where Name = '" & Replace(sNetName, "'", "''") & "' and SeqId = " & sSequenceID
            myDT = New DataTable
            m_LastDatabaseError = m_Database.ExecuteQuery(mySQL, myDT)
            If m_LastDatabaseError = HWVDBDatabase.HWDatabase.enumErrorCode.Success Then
                ' If several rows match, the last one read wins; if none match, the initial "-1"
                ' is returned, while a failed query returns "0", so callers must treat both as not
                ' found.
                For Each myDR In myDT.Rows
                    NetId = CType(myDR(0), String)
                Next
                myDT.Dispose()
                myDT = Nothing
                Return NetId
            Else
                Return "0"
            End If
        Catch ex As OleDb.OleDbException
            MsgBox(ex.Message & vbCrLf & m_DatabaseName & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, m_TableName & " - Get Net Id")
        End Try
        Return "0"
    End Function

    ''' <summary>
    ''' Stores a pin count in column index 10 of the Components row whose CompNetId equals sNetId,
    ''' after reloading the Components table so rows added by AddComponent are visible.
    ''' </summary>
    Public Function SetNetNumberOfPins(ByVal sNetId As String, ByVal iNumberOfPins As Short) As Boolean
        Dim myKey(0) As DataColumn
        Dim row As DataRow
        Dim myError As HWVDBDatabase.HWDatabase.enumErrorCode
        Dim myValues() As Object
        Dim iChangedRecords As Integer
        Dim mySQL As String
        Try
            If Not m_ComponentDataTable Is Nothing Then
                m_ComponentDataTable = New DataTable("Components")
            End If
            If Not m_ComponentDataTable Is Nothing Then
                mySQL = "select * from Components"
                myError = m_Database.ExecuteQuery(mySQL, m_ComponentDataTable)
                If myError = HWVDBDatabase.HWDatabase.enumErrorCode.Success Then
                    m_ComponentDataView = New DataView(m_ComponentDataTable)
                    m_ComponentDataView.AllowNew = True
                    m_ComponentDataView.AllowDelete = True
                    m_ComponentDataView.AllowEdit = True
                Else
                    MsgBox("Database Error:" & vbCrLf & m_Database.ErrorMessage(myError), MsgBoxStyle.OkOnly, "Set Data Table")
                    MsgBox("SQL: " & mySQL, MsgBoxStyle.OkOnly)
                    Return False
                End If
                If Not m_ComponentDataTable.Rows Is Nothing Then
                    ' Setting CompNetId as the primary key is what makes Rows.Find work; Find
                    ' converts the string sNetId to the key column's type, so "42" finds the row
                    ' with CompNetId 42.
                    myKey(0) = m_ComponentDataTable.Columns.Item("CompNetId")
                    m_ComponentDataTable.PrimaryKey = myKey
                    row = m_ComponentDataTable.Rows.Find(sNetId)
                    If Not row Is Nothing Then
                        ' The full row is copied and sent back with only column 10 changed, so the
                        ' other columns are rewritten with their current values.
                        myValues = row.ItemArray
                        myValues(10) = iNumberOfPins
                        ' True is returned once the update has been attempted; the update's own
                        ' status is kept only in m_LastDatabaseError, so callers check
                        ' GetDatabaseErrorMessage.
                        m_LastDatabaseError = m_Database.UpdateRecord("Components", myValues, myValues(0).ToString, "CompNetId", iChangedRecords)
                        Return True
                    Else
                        MsgBox("Data Row Not Available", MsgBoxStyle.OkOnly, m_TableName & " - Set Number Of Pins")
                    End If
                Else
                    MsgBox("Components Rows not Available", MsgBoxStyle.OkOnly, m_TableName & " - Set Number Of Pins")
                End If
            Else
                MsgBox("Components Table not Available", MsgBoxStyle.OkOnly, m_TableName & " - Set Number Of Pins")
            End If
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & m_DatabaseName & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, m_TableName & " - Set Number Of Pins")
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Scans the cached Sequences table, which is current after OpenDatabase or AddSequence, and
    ''' returns one more than the largest OrderNumber; for example orders 3, 7 and a null give 8,
    ''' and an empty table gives 1.
    ''' </summary>
    Public Function GetNextSequenceOrderNumber() As Long
        Dim MaxID As Long
        Dim row As DataRow
        Try
            MaxID = 0
            For Each row In m_SequenceDataTable.Rows
                ' Null order numbers are skipped, so a row without one does not affect the
                ' maximum.
                If row.Item("OrderNumber") IsNot DBNull.Value Then
                    ' Val compares numerically, so a text value "12" beats "9"; the CType then
                    ' stores the same value as a Long.
                    If Val(row.Item("OrderNumber")) > MaxID Then
                        MaxID = CType(row.Item("OrderNumber"), Long)
                    End If
                End If
            Next
            Return MaxID + 1
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & m_DatabaseName & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, m_TableName & " - Get Next Sequence Order Number")
        End Try
        ' 999 is returned when the scan throws, for example when the Sequences table was never
        ' loaded.
        Return 999
    End Function

    ''' <summary>
    ''' Returns the install folder stored in the "Directory" value under a fixed machine-wide
    ''' settings key, or "" when the key or value is missing or an exception is caught.
    ''' </summary>
    Public Function GetCAMCADPath() As String
        ' =======================================
        Dim LocalMachineKey As RegistryKey
        Dim LocalMachineSubKey As RegistryKey
        Dim myReturn As String
        Dim mySettings As RegistryKey
        Dim m_Path As String

        ' ==== Get {Computer}\HKEY_LOCAL_MACHINE\Software Key
        LocalMachineKey = Registry.LocalMachine
        ' Software is opened read-only because nothing is written here; this open is outside the
        ' Try, so its failures reach the caller.
        LocalMachineSubKey = LocalMachineKey.OpenSubKey("Software")
        Try
            ' ==== Get {Computer}\HKEY_LOCAL_MACHINE\Software\Router Solutions\CAMCAD\Settings Key
            m_Path = "Router Solutions\CAMCAD\Settings"
            mySettings = LocalMachineSubKey.OpenSubKey(m_Path)
            ' A missing settings key means the tool's settings were not found on this machine,
            ' reported as "".
            If mySettings Is Nothing Then
                Return ""
            End If
            ' ==== Get Directory value
            myReturn = CType(mySettings.GetValue("Directory"), String)
            If myReturn Is Nothing Then
                myReturn = ""
            End If
            Return myReturn
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & m_DatabaseName & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, m_TableName & " - Get CAMCAD Path")
        Finally
            If mySettings IsNot Nothing Then mySettings.Close()
            If LocalMachineSubKey IsNot Nothing Then LocalMachineSubKey.Close()
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Asks the database for the number of columns in sTableName, which is the length the value
    ''' arrays passed to the Add methods must have; -1 means the query failed or threw.
    ''' </summary>
    Public Function GetColumnCount(ByVal sTableName As String) As Integer
        ' ===================================================================
        Dim iCount As Integer
        Try
            m_LastDatabaseError = m_Database.GetColumnCount(sTableName, iCount)
            If m_LastDatabaseError = HWVDBDatabase.HWDatabase.enumErrorCode.Success Then
                Return iCount
            End If
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & m_DatabaseName & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, m_TableName & " - Get Column Count")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Accepts the Integer statuses returned by the Add methods and casts them back to the enum
    ''' before asking the database for the text.
    ''' </summary>
    Public Function ErrorMessage(ByVal iErrorNumber As Integer) As String
        Return m_Database.ErrorMessage(CType(iErrorNumber, HWVDBDatabase.HWDatabase.enumErrorCode))
    End Function

End Class
