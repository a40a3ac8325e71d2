' Stand-in for the Workstation's database library, which this machine cannot have. It holds only
' the members that WorkstationDB calls, and hands the work to SQLite (Mono.Data.Sqlite) on the
' board database file whose path the Workstation passes. Values go to a table's columns by
' position; column 0 is the key that the database assigns.
Imports Mono.Data.Sqlite

Namespace HWVDBDatabase

    Public Class HWDatabase
        Implements IDisposable

        Public Enum enumErrorCode
            Success = 0
            NotOpen
            OpenFailed
            QueryFailed
            AddFailed
            UpdateFailed
        End Enum

        Private m_Connection As SqliteConnection
        Private m_LastMessage As String = ""

        Public Function Open(ByVal sPath As String) As enumErrorCode
            If Not System.IO.File.Exists(sPath) Then
                m_LastMessage = "Database file not found: " & sPath
                Return enumErrorCode.OpenFailed
            End If
            Try
                m_Connection = New SqliteConnection("Data Source=" & sPath)
                m_Connection.Open()
                Return enumErrorCode.Success
            Catch ex As Exception
                m_LastMessage = ex.Message
                m_Connection = Nothing
                Return enumErrorCode.OpenFailed
            End Try
        End Function

        Public Function ExecuteQuery(ByVal sSQL As String, ByVal oTable As DataTable) As enumErrorCode
            If m_Connection Is Nothing Then Return enumErrorCode.NotOpen
            Try
                Using oAdapter As New SqliteDataAdapter(sSQL, m_Connection)
                    oAdapter.Fill(oTable)
                End Using
                Return enumErrorCode.Success
            Catch ex As Exception
                m_LastMessage = ex.Message
                Return enumErrorCode.QueryFailed
            End Try
        End Function

        Public Function GetColumnCount(ByVal sTable As String, ByRef iCount As Integer) As enumErrorCode
            Dim oColumns As String() = Nothing
            Dim eError As enumErrorCode = ColumnNames(sTable, oColumns)
            If eError = enumErrorCode.Success Then iCount = oColumns.Length
            Return eError
        End Function

        ''' <summary>
        ''' Inserts values(1..n) into the table's columns 1..n; the key column (column 0) is left
        ''' for the database to assign, and its new value comes back in iNewId.
        ''' </summary>
        Public Function AddRecord(ByVal sTable As String, ByVal sKeyColumn As String, ByVal oValues() As Object, ByRef iNewId As Integer) As enumErrorCode
            Dim oColumns As String() = Nothing
            Dim eError As enumErrorCode = ColumnNames(sTable, oColumns)
            If eError <> enumErrorCode.Success Then Return eError
            Try
                Using oCommand As SqliteCommand = m_Connection.CreateCommand()
                    Dim sNames As String = "", sParameters As String = ""
                    For i As Integer = 1 To Math.Min(oColumns.Length, oValues.Length) - 1
                        sNames &= If(i > 1, ",", "") & "[" & oColumns(i) & "]"
                        sParameters &= If(i > 1, ",", "") & "@p" & i
                        oCommand.Parameters.AddWithValue("@p" & i, DbValue(oValues(i)))
                    Next
                    oCommand.CommandText = "INSERT INTO [" & sTable & "] (" & sNames & ") VALUES (" & sParameters & ")"
                    oCommand.ExecuteNonQuery()
                    oCommand.CommandText = "SELECT last_insert_rowid()"
                    iNewId = CInt(oCommand.ExecuteScalar())
                End Using
                Return enumErrorCode.Success
            Catch ex As Exception
                m_LastMessage = ex.Message
                Return enumErrorCode.AddFailed
            End Try
        End Function

        ''' <summary>
        ''' Writes values(1..n) over the row whose key column equals sKeyValue.
        ''' </summary>
        Public Function UpdateRecord(ByVal sTable As String, ByVal oValues() As Object, ByVal sKeyValue As String, ByVal sKeyColumn As String, ByRef iChangedRecords As Integer) As enumErrorCode
            Dim oColumns As String() = Nothing
            Dim eError As enumErrorCode = ColumnNames(sTable, oColumns)
            If eError <> enumErrorCode.Success Then Return eError
            Try
                Using oCommand As SqliteCommand = m_Connection.CreateCommand()
                    Dim sSet As String = ""
                    For i As Integer = 1 To Math.Min(oColumns.Length, oValues.Length) - 1
                        sSet &= If(i > 1, ",", "") & "[" & oColumns(i) & "]=@p" & i
                        oCommand.Parameters.AddWithValue("@p" & i, DbValue(oValues(i)))
                    Next
                    oCommand.Parameters.AddWithValue("@key", sKeyValue)
                    oCommand.CommandText = "UPDATE [" & sTable & "] SET " & sSet & " WHERE [" & sKeyColumn & "]=@key"
                    iChangedRecords = oCommand.ExecuteNonQuery()
                End Using
                Return enumErrorCode.Success
            Catch ex As Exception
                m_LastMessage = ex.Message
                Return enumErrorCode.UpdateFailed
            End Try
        End Function

        Public Function ErrorMessage(ByVal eError As enumErrorCode) As String
            If eError = enumErrorCode.Success Then Return "Success"
            Return eError.ToString() & ": " & m_LastMessage
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            If m_Connection IsNot Nothing Then m_Connection.Dispose()
            m_Connection = Nothing
        End Sub

        Private Function ColumnNames(ByVal sTable As String, ByRef oColumns As String()) As enumErrorCode
            Dim oInfo As New DataTable
            Dim eError As enumErrorCode = ExecuteQuery("PRAGMA table_info([" & sTable & "])", oInfo)
            If eError <> enumErrorCode.Success Then Return eError
            If oInfo.Rows.Count = 0 Then
                m_LastMessage = "No such table: " & sTable
                Return enumErrorCode.QueryFailed
            End If
            oColumns = New String(oInfo.Rows.Count - 1) {}
            For i As Integer = 0 To oInfo.Rows.Count - 1
                oColumns(i) = CStr(oInfo.Rows(i)("name"))
            Next
            Return enumErrorCode.Success
        End Function

        Private Shared Function DbValue(ByVal oValue As Object) As Object
            If oValue Is Nothing Then Return DBNull.Value
            Return oValue
        End Function

    End Class

End Namespace
