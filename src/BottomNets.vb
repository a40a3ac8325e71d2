''' <summary>
''' Ordered, 1-based list of the bottom side's SOLRAZONet records, each pairing a net name and pin
''' name with a numeric X/Y location, held in a VB Collection.
''' </summary>
Class BottomNets
    Implements System.Collections.IEnumerable

    Private mCol As Collection

    Public Function Add(ByRef NetName As String, ByRef PinName As String, ByRef XLocation As Double, ByRef YLocation As Double, Optional ByRef sKey As String = "") As SOLRAZONet
        'create a new object
        On Error GoTo AllErrors
        Dim objNewMember As SOLRAZONet
        objNewMember = New SOLRAZONet
        'set the properties passed into the method
        objNewMember.NetName = NetName
        objNewMember.PinName = PinName
        objNewMember.XLocation = XLocation
        objNewMember.YLocation = YLocation
        'add to the collection
        If Len(sKey) = 0 Then
            mCol.Add(objNewMember)
        Else
            mCol.Add(objNewMember, sKey)
        End If
        'return the object created
        Add = objNewMember
        objNewMember = Nothing
        Exit Function
AllErrors:       DisplayError("SOLRAZO IMPORT", "Bottom Nets Add")
    End Function

    Public ReadOnly Property Count() As Integer
        Get
            On Error GoTo AllErrors
            Count = mCol.Count()
            Exit Property
AllErrors:       DisplayError("SOLRAZO IMPORT", "Bottom Nets Get Count")
        End Get
    End Property

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return mCol.GetEnumerator()
    End Function

    Public Sub Remove(ByRef vntIndexKey As Integer)
        On Error GoTo AllErrors
        mCol.Remove(vntIndexKey)
        Exit Sub
AllErrors:       DisplayError("SOLRAZO IMPORT", "Bottom Nets Remove")
    End Sub

    Public Sub New()
        mCol = New Collection
    End Sub

End Class
