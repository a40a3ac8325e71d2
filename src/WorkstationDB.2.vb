' Opens a database file through the OLE DB provider, loads the Board, Sequence, Component, Pin and
' Range tables into one shared DataSet, and writes rows back one at a time. Each Add method
' appends a row in memory, pushes it to the database through that table's adapter with a command
' builder made just before Update, then commits locally with AcceptChanges. Sequence, Component
' and Pin inserts read back their new key with @@identity on the same open connection. Component
' edits find rows by primary key, which needs the schema loaded in the constructor. Registry
' helpers read and write string settings under Software keys.
Option Strict Off
Option Explicit On 

Imports System
Imports System.Data
Imports System.Data.OleDb
Imports System.IO
Imports Microsoft.Win32


Public Class WorkstationDB


#Region "Class Variables"

    Private m_Database As OleDbConnection
    Private m_DatabaseName As String

    ''' <summary>
    ''' Holds all five tables in memory; the Add and edit methods change it first and then push
    ''' those changes to the database.
    ''' </summary>
    Private m_DataSet As DataSet

    Private m_BoardDataAdapter As OleDbDataAdapter
    Private m_BoardDataView As DataView

    Private m_SequenceDataAdapter As OleDbDataAdapter
    Private m_SequenceDataView As DataView

    Private m_ComponentDataAdapter As OleDbDataAdapter
    Private m_ComponentDataView As DataView

    Private m_PinDataAdapter As OleDbDataAdapter
    Private m_PinDataView As DataView

    Private m_RangeDataAdapter As OleDbDataAdapter
    Private m_RangeDataView As DataView

    ''' <summary>
    ''' Used only as a prefix in message box titles.
    ''' </summary>
    Private m_TableName As String
    Private m_Name As String
    Private m_ID As String


#End Region

#Region "Construction and Destruction"

    ''' <summary>
    ''' Any failure while opening or loading is shown in a message box and not rethrown, so the
    ''' fields after the failing step stay Nothing and later calls that use them will throw.
    ''' </summary>
    Public Sub New(ByVal DbName As String)

        ' *** Set the database name
        m_DatabaseName = DbName

        ' *** Open the database connection
        Dim Connection As String = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" + DbName

        ' *** Open the database connection
        Try

            m_Database = New OleDbConnection(Connection)
            m_Database.Open()

            m_DataSet = New DataSet

            Dim SqlCommand As String

            ' *** Load Board table data rows 
            SqlCommand = "select * from Board"

            m_BoardDataAdapter = New OleDbDataAdapter(SqlCommand, m_Database)
            ' FillSchema before Fill copies the primary key and column types into the DataTable,
            ' which Rows.Find in the Component methods depends on.
            m_BoardDataAdapter.FillSchema(m_DataSet, SchemaType.Mapped, "Board")
            m_BoardDataAdapter.Fill(m_DataSet, "Board")
            m_BoardDataView = New DataView(m_DataSet.Tables("Board"))

            ' *** Load Sequence table data rows 
            SqlCommand = "select * from Sequence"

            m_SequenceDataAdapter = New OleDbDataAdapter(SqlCommand, m_Database)
            m_SequenceDataAdapter.FillSchema(m_DataSet, SchemaType.Mapped, "Sequence")
            m_SequenceDataAdapter.Fill(m_DataSet, "Sequence")
            m_SequenceDataView = New DataView(m_DataSet.Tables("Sequence"))

            ' *** Load Component table data rows 
            SqlCommand = "select * from Component"

            m_ComponentDataAdapter = New OleDbDataAdapter(SqlCommand, m_Database)
            m_ComponentDataAdapter.FillSchema(m_DataSet, SchemaType.Mapped, "Component")
            m_ComponentDataAdapter.Fill(m_DataSet, "Component")
            m_ComponentDataView = New DataView(m_DataSet.Tables("Component"))

            ' *** Load Pin table data rows 
            SqlCommand = "select * from Pin"

            m_PinDataAdapter = New OleDbDataAdapter(SqlCommand, m_Database)
            m_PinDataAdapter.FillSchema(m_DataSet, SchemaType.Mapped, "Pin")
            m_PinDataAdapter.Fill(m_DataSet, "Pin")
            m_PinDataView = New DataView(m_DataSet.Tables("Pin"))

            ' *** Load Range table data rows 
            SqlCommand = "select * from Range"

            m_RangeDataAdapter = New OleDbDataAdapter(SqlCommand, m_Database)
            m_RangeDataAdapter.FillSchema(m_DataSet, SchemaType.Mapped, "Range")
            m_RangeDataAdapter.Fill(m_DataSet, "Range")
            m_RangeDataView = New DataView(m_DataSet.Tables("Range"))

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Open Database")
        End Try

    End Sub


#End Region

#Region "Open Tables"

    Public Function GetUOM() As String
        ' Reads column 7 of the first Board row by position; throws if the Board table has no
        ' rows, and converts the value to String implicitly.
        Return m_BoardDataView.Table.Rows(0).Item(7)
    End Function


    ''' <summary>
    ''' Stores the whole file's bytes in the CCFile column of the first Board row; returns False for
    ''' an empty path or an empty Board table, and only database errors are caught, so file errors
    ''' reach the caller.
    ''' </summary>
    Public Function SetCCFile(ByVal sFilePath As String) As Boolean

        Try
            If sFilePath <> "" Then
                Dim byteCCFile() As Byte
                Dim reader As New BinaryReader(File.OpenRead(sFilePath))
                byteCCFile = reader.ReadBytes(reader.BaseStream.Length)
                reader.Close()

                ' *** Edit the first row of the Board table
                If m_DataSet.Tables("Board").Rows.Count = 0 Then
                    Return False
                End If
                Dim BoardRow As DataRow = m_DataSet.Tables("Board").Rows(0)
                If BoardRow Is Nothing Then
                    Return False
                End If

                ' BeginEdit and EndEdit bracket the change so the row is marked Modified, which is
                ' what makes Update send it.
                BoardRow.BeginEdit()
                BoardRow.Item("CCFile") = byteCCFile
                BoardRow.EndEdit()

                ' *** Update the Board table
                Dim CommandBuilder As New OleDbCommandBuilder(m_BoardDataAdapter)
                ' The command builder attached to the adapter generates the UPDATE from the
                ' adapter's select text; Update sends only rows whose state is not Unchanged.
                m_BoardDataAdapter.Update(m_DataSet, "Board")
                ' Commits the edit in memory so the row is not sent again by a later Update.
                m_DataSet.Tables("Board").AcceptChanges()

                ' Disposing the builder after Update is safe because the command it produced has
                ' already run.
                CommandBuilder.Dispose()
                CommandBuilder = Nothing

                Return True
            End If

            Return False

        Catch exception As OleDbException
            MsgBox(exception.Message, MsgBoxStyle.Critical, m_TableName & " - Add Data Row")
            Return False
        End Try

    End Function


    ''' <summary>
    ''' v is assigned to the new row by position, so it must list values in the Sequence table's
    ''' column order; returns the database-generated key, or 0 when an error is caught because no
    ''' Return is reached.
    ''' </summary>
    Public Function AddSequence(ByVal v() As Object) As Long

        Try
            Dim CommandBuilder As OleDbCommandBuilder
            Dim LineRow As DataRow

            Dim sTableName As String
            Dim lGeneratedID As Long

            ' *** Add the new row to the Sequence table
            sTableName = "Sequence"
            LineRow = m_DataSet.Tables(sTableName).NewRow
            LineRow.ItemArray = v
            m_DataSet.Tables(sTableName).Rows.Add(LineRow)

            ' *** Update the Sequence table
            CommandBuilder = New OleDbCommandBuilder(m_SequenceDataAdapter)
            m_SequenceDataAdapter.Update(m_DataSet, sTableName)
            m_DataSet.Tables(sTableName).AcceptChanges()

            CommandBuilder.Dispose()
            CommandBuilder = Nothing

            Dim SQLText As String
            ' @@identity gives the last identity created on this connection, whatever the table;
            ' the "from Sequence" part does not narrow it, so this must run right after the Update
            ' above.
            SQLText = "select @@identity from Sequence"
            Dim OleDbCommand As New OleDbCommand(SQLText, m_Database)
            lGeneratedID = CLng(OleDbCommand.ExecuteScalar)

            ' Refills the Sequence table from the database; with the primary key loaded, rows are
            ' merged by key rather than duplicated.
            m_SequenceDataAdapter.Fill(m_DataSet, "Sequence")

            Return lGeneratedID

        Catch exception As OleDbException
            MsgBox(exception.Message + ControlChars.NewLine + m_DatabaseName + ControlChars.NewLine + exception.StackTrace, MsgBoxStyle.Critical, m_TableName & " - Add Sequence Data Row")

        Catch ex As Exception
            ' Any non-database error also ends with the default return of 0.
            MsgBox(Err.Description, MsgBoxStyle.OkOnly)
        End Try

    End Function


    ''' <summary>
    ''' Same steps as AddSequence for the Component table; only database errors are caught, and on
    ''' one the function returns 0.
    ''' </summary>
    Public Function AddComponent(ByVal v() As Object) As Long

        Try
            Dim CommandBuilder As OleDbCommandBuilder
            Dim CompRow As DataRow
            Dim sTableName As String
            Dim lGeneratedID As Long

            ' *** Create the new row 
            sTableName = "Component"
            CompRow = m_DataSet.Tables(sTableName).NewRow
            CompRow.ItemArray = v
            m_DataSet.Tables(sTableName).Rows.Add(CompRow)

            ' *** Update the Component/Net table
            CommandBuilder = New OleDbCommandBuilder(m_ComponentDataAdapter)
            m_ComponentDataAdapter.Update(m_DataSet, "Component")
            m_DataSet.Tables("Component").AcceptChanges()

            CommandBuilder.Dispose()
            CommandBuilder = Nothing

            Dim SQLText As String
            ' Must follow the Update on this connection so the identity read belongs to the row
            ' just inserted.
            SQLText = "select @@identity from Component"
            Dim OleDbCommand As New OleDbCommand(SQLText, m_Database)
            lGeneratedID = CLng(OleDbCommand.ExecuteScalar)

            ' Refreshes the in-memory Component table so Rows.Find in the NumberOfPins methods
            ' sees current values.
            m_ComponentDataAdapter.Fill(m_DataSet, "Component")
            Return lGeneratedID

        Catch exception As OleDbException
            MsgBox(exception.Message + ControlChars.NewLine + m_DatabaseName + ControlChars.NewLine + exception.StackTrace, MsgBoxStyle.Critical, m_TableName & " - Add Component/Net Data Row")
        End Try

    End Function


    ''' <summary>
    ''' Inserts a Pin row and returns its generated key, or 0 on a database error; the Pin table is
    ''' not refilled afterwards.
    ''' </summary>
    Public Function AddPin(ByVal v() As Object) As Long

        Try
            Dim CommandBuilder As OleDbCommandBuilder
            Dim myRow As DataRow

            ' *** Add the new data row to the Pin table
            myRow = m_DataSet.Tables("Pin").NewRow
            myRow.ItemArray = v
            m_DataSet.Tables("Pin").Rows.Add(myRow)

            ' *** Update the Pin table
            CommandBuilder = New OleDbCommandBuilder(m_PinDataAdapter)
            m_PinDataAdapter.Update(m_DataSet, "Pin")
            m_DataSet.Tables("Pin").AcceptChanges()

            CommandBuilder.Dispose()
            CommandBuilder = Nothing

            Dim SQLText As String
            SQLText = "select @@identity from Pin"
            Dim OleDbCommand As New OleDbCommand(SQLText, m_Database)
            Dim lGeneratedID As Long = CLng(OleDbCommand.ExecuteScalar)

            Return lGeneratedID

        Catch exception As OleDbException
            MsgBox(exception.Message + ControlChars.NewLine + m_DatabaseName + ControlChars.NewLine + exception.StackTrace, MsgBoxStyle.Critical, m_TableName & " - Add Pin Data Row")
        End Try

    End Function


    ''' <summary>
    ''' Returns 1 after a successful insert and -1 on a database error; no generated key is read for
    ''' Range rows.
    ''' </summary>
    Public Function AddRange(ByVal v() As Object) As Long

        Try
            Dim CommandBuilder As OleDbCommandBuilder
            Dim RangeRow As DataRow

            ' *** Add the new data row to the Range table
            RangeRow = m_DataSet.Tables("Range").NewRow
            RangeRow.ItemArray = v
            m_DataSet.Tables("Range").Rows.Add(RangeRow)

            ' *** Update the Range table
            CommandBuilder = New OleDbCommandBuilder(m_RangeDataAdapter)
            m_RangeDataAdapter.Update(m_DataSet, "Range")
            m_DataSet.Tables("Range").AcceptChanges()

            CommandBuilder.Dispose()
            CommandBuilder = Nothing

            Return 1

        Catch exception As OleDbException
            MsgBox(exception.Message + ControlChars.NewLine + m_DatabaseName + ControlChars.NewLine + exception.StackTrace, MsgBoxStyle.Critical, m_TableName & " - Add Range Data Row")
            Return CLng(-1)
        End Try

    End Function


    ''' <summary>
    ''' Opens the Software key under the current user, then the fixed product subkey plus sKey
    ''' read-only, and returns the named value as text. Returns "" when the subkey or value is
    ''' missing or on any error, including a missing Software key, which fails inside the Try.
    ''' </summary>
    Public Function GetRegistrySetting(ByVal sKey As String, ByVal sValue As String) As String

        Dim CurrentUserRegistryKey As RegistryKey = Registry.CurrentUser
        Dim MainRegistryKey As RegistryKey
        Dim SettingRegistryKey As RegistryKey

        MainRegistryKey = CurrentUserRegistryKey.OpenSubKey("Software", True)

        Try


            Dim sValueSub As String = "Dorrovel\Workstation 4.0\"
            sValueSub &= sKey
            SettingRegistryKey = MainRegistryKey.OpenSubKey(sValueSub)
            If SettingRegistryKey Is Nothing Then
                Return ""
            Else
                ' GetValue returns Object; with Option Strict Off it is converted to String
                ' implicitly.
                Dim sReturnValue As String = SettingRegistryKey.GetValue(sValue)
                If (sReturnValue Is Nothing) Then
                    Return ""
                Else
                    Return sReturnValue
                End If
            End If

        Catch exception As Exception
            MsgBox(exception.Message + ControlChars.NewLine + exception.StackTrace, MsgBoxStyle.Critical, "Open Database")
            Return ""
        Finally
            ' Runs on every path, including the early Returns, so both opened keys are always
            ' released.
            If SettingRegistryKey IsNot Nothing Then SettingRegistryKey.Close()
            If MainRegistryKey IsNot Nothing Then MainRegistryKey.Close()
        End Try

    End Function

    ''' <summary>
    ''' Writes a string value into an existing subkey only; if the subkey is missing nothing is
    ''' created and the Sub returns quietly, with the Finally block still closing the keys.
    ''' </summary>
    Public Sub SetRegistrySetting(ByVal sKey As String, ByVal sName As String, ByVal sValue As String)

        Dim CurrentUserRegistryKey As RegistryKey = Registry.CurrentUser
        Dim MainRegistryKey As RegistryKey
        Dim SettingRegistryKey As RegistryKey

        MainRegistryKey = CurrentUserRegistryKey.OpenSubKey("Software", True)

        Try


            Dim sValueSub As String = "Dorrovel\Workstation 4.0\"
            sValueSub &= sKey
            SettingRegistryKey = MainRegistryKey.OpenSubKey(sValueSub, True)
            If SettingRegistryKey Is Nothing Then
                Exit Sub
            Else
                SettingRegistryKey.SetValue(sName, sValue)
            End If

        Catch exception As Exception
            MsgBox(exception.Message + ControlChars.NewLine + exception.StackTrace, MsgBoxStyle.Critical, "Open Database")
        Finally
            If SettingRegistryKey IsNot Nothing Then SettingRegistryKey.Close()
            If MainRegistryKey IsNot Nothing Then MainRegistryKey.Close()
        End Try

    End Sub


    ''' <summary>
    ''' Queries the database directly rather than the DataSet, returning column 0 of the matching
    ''' Component row, or "" when none match or a database error occurs.
    ''' </summary>
    Public Function GetNetID(ByVal sSequenceID As String, ByVal sNetName As String) As String

        Try
            ' *** Find the net with this name in the given sequence.
            Dim SelectCommand As String
            ' OLE DB uses positional ? markers, so the parameters below must be added in this
            ' order; their names are ignored.
            SelectCommand = "select * from Component where Name = ? and SeqId = ?"

            Dim ComponentTable As New DataTable
            Dim DataAdapter As New OleDbDataAdapter(SelectCommand, m_Database)
            DataAdapter.SelectCommand.Parameters.AddWithValue("@Name", sNetName)
            ' Val turns the sequence text into a number; non-numeric text gives 0, which matches
            ' no sequence unless one has id 0.
            DataAdapter.SelectCommand.Parameters.AddWithValue("@SeqId", Val(sSequenceID))
            DataAdapter.Fill(ComponentTable)

            Dim sNetId As String
            sNetId = ""

            ' If several rows match, the last one read wins.
            For Each ComponentRow As DataRow In ComponentTable.Rows
                sNetId = ComponentRow.Item(0)
            Next

            ComponentTable.Dispose()
            ComponentTable = Nothing
            DataAdapter.Dispose()
            DataAdapter = Nothing

            Return sNetId

        Catch exception As OleDbException
            MsgBox(exception.Message, MsgBoxStyle.Critical, m_TableName & " - Get Net ID")
        End Try

        Return ""

    End Function

    ''' <summary>
    ''' Adds one to the stored pin count for the Component row with this key and saves it; returns
    ''' False when no row has that key.
    ''' </summary>
    Public Function IncrementNetNumberOfPins(ByVal sNetId As String) As Boolean

        Try
            ' *** Find the Component row to edit
            Dim ComponentRow As DataRow = m_DataSet.Tables("Component").Rows.Find(sNetId)
            If ComponentRow Is Nothing Then
                Return False
            End If

            ComponentRow.BeginEdit()
            ' The count is kept as text: "4" becomes 5 and is written back as "5"; an empty or
            ' non-numeric value counts as 0, so it becomes "1".
            ComponentRow.Item("NumberOfPins") = CStr(CInt(Val(ComponentRow.Item("NumberOfPins"))) + 1)
            ComponentRow.EndEdit()

            ' *** Update the Component table
            Dim CommandBuilder As New OleDbCommandBuilder(m_ComponentDataAdapter)
            m_ComponentDataAdapter.Update(m_DataSet, "Component")
            m_DataSet.Tables("Component").AcceptChanges()

            CommandBuilder.Dispose()
            CommandBuilder = Nothing

            Return True

        Catch exception As OleDbException
            MsgBox(exception.Message, MsgBoxStyle.Critical, m_TableName & " - Add Data Row")
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Overwrites the pin count with the given number, stored as text, and saves it; returns False
    ''' when the key is not found.
    ''' </summary>
    Public Function SetNetNumberOfPins(ByVal sNetId As String, ByVal iNumberOfPins As Short) As Boolean

        Try
            ' *** Find the Component row to edit
            Dim ComponentRow As DataRow = m_DataSet.Tables("Component").Rows.Find(sNetId)
            If ComponentRow Is Nothing Then
                Return False
            End If

            ComponentRow.BeginEdit()
            ComponentRow.Item("NumberOfPins") = CStr(iNumberOfPins)
            ComponentRow.EndEdit()

            ' *** Update the Component table
            Dim CommandBuilder As New OleDbCommandBuilder(m_ComponentDataAdapter)
            m_ComponentDataAdapter.Update(m_DataSet, "Component")
            m_DataSet.Tables("Component").AcceptChanges()

            CommandBuilder.Dispose()
            CommandBuilder = Nothing

            Return True

        Catch exception As OleDbException
            MsgBox(exception.Message, MsgBoxStyle.Critical, m_TableName & " - Add Data Row")
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Returns 0 when the key is not found and -1 only on a database error; other errors reach the
    ''' caller.
    ''' </summary>
    Public Function GetNetNumberOfPins(ByVal sNetId As String) As Integer

        Try
            ' *** Find the Component row
            Dim ComponentRow As DataRow = m_DataSet.Tables("Component").Rows.Find(sNetId)
            If ComponentRow Is Nothing Then
                Return 0
            End If

            ' Reads the count by position, column 11, rather than by the NumberOfPins name used by
            ' the setters; the two must refer to the same column. Val yields a Double that is
            ' converted to Integer on return.
            Return Val(ComponentRow.ItemArray(11))

        Catch exception As OleDbException
            MsgBox(exception.Message, MsgBoxStyle.Critical, m_TableName & " - Add Data Row")
            Return -1
        End Try

    End Function

    ''' <summary>
    ''' Scans the in-memory Sequence rows for the largest OrderNumber and returns one more: orders
    ''' 1, 3 and 2 give 4, and an empty table gives 1. Rows added through AddSequence are counted
    ''' because they stay in the DataSet; on a caught error the function returns 0.
    ''' </summary>
    Public Function GetNextSequenceOrderNumber() As Long

        Try
            Dim Sequence As DataRow

            Dim NextOrder As Long
            NextOrder = 0

            For Each Sequence In m_DataSet.Tables("Sequence").Rows
                ' Val makes the comparison numeric, so empty or non-numeric order values count as
                ' 0 and never win.
                If Val(Sequence("OrderNumber")) > NextOrder Then
                    NextOrder = Sequence("OrderNumber")
                End If
            Next Sequence

            Return NextOrder + 1

        Catch exception As OleDbException
            MsgBox(exception.Message + ControlChars.NewLine + m_DatabaseName + ControlChars.NewLine + exception.StackTrace, MsgBoxStyle.Critical, m_TableName & " - Add Sequence Data Row")

        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.OkOnly)
        End Try

    End Function


    ''' <summary>
    ''' Reads the Directory value from a fixed subkey of the local machine's Software key, opened
    ''' read-only, and returns "" when the key or value is missing or any error occurs.
    ''' </summary>
    Public Function GetCAMCADPath() As String

        Dim LocalMachineRegistryKey As RegistryKey = Registry.LocalMachine
        Dim MainRegistryKey As RegistryKey
        Dim SettingRegistryKey As RegistryKey

        ' *** Read the path from the registry
        MainRegistryKey = LocalMachineRegistryKey.OpenSubKey("Software")

        Try
            Dim sValueSub As String = "Router Solutions\CAMCAD\Settings"
            SettingRegistryKey = MainRegistryKey.OpenSubKey(sValueSub)
            If SettingRegistryKey Is Nothing Then
                Return ""
            Else
                Dim sReturnValue As String = SettingRegistryKey.GetValue("Directory")
                If (sReturnValue Is Nothing) Then
                    Return ""
                Else
                    Return sReturnValue
                End If
            End If

        Catch exception As Exception
            MsgBox(exception.Message + ControlChars.NewLine + exception.StackTrace, MsgBoxStyle.Critical, "Open Database")
            Return ""
        Finally
            ' Closes whichever keys were opened, on every exit path.
            If SettingRegistryKey IsNot Nothing Then SettingRegistryKey.Close()
            If MainRegistryKey IsNot Nothing Then MainRegistryKey.Close()
        End Try

    End Function

#End Region

End Class
