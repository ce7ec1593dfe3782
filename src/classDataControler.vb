''' <summary>
''' Reads a location table named LLL from an XML file through a DataSet. XMLLoader returns that
''' table, and SearchLLL scans it for the first row whose 地名 column equals the given name, returning
''' its LocLog and LocLat. RegWriter reloads the file, overwrites Reg and Act in the first row only,
''' and writes the whole DataSet back to the same path.
''' </summary>
Public Class classDataControler
    Public Function XMLLoader(ByVal XmlPath As String) As DataTable
        Dim LDataSet As New DataSet
        Dim LDataTable As DataTable
        LDataSet.ReadXml(XmlPath)
        LDataTable = LDataSet.Tables("LLL")
        Return LDataTable
    End Function

    Public Sub RegWriter(ByVal XmlPath As String, ByVal strReg As String, ByVal strAct As String)
        Dim LDataSet As New DataSet
        Dim LDataTable As DataTable
        LDataSet.ReadXml(XmlPath)
        LDataTable = LDataSet.Tables("LLL")
        LDataTable.Rows(0).Item("Reg") = strReg
        LDataTable.Rows(0).Item("Act") = strAct
        LDataSet.WriteXml(XmlPath)
    End Sub

    Public Function SearchLLL(ByVal LocName As String, ByVal LLLTable As DataTable) As Double()
        Dim LLogLat(1) As Double
        Dim i, j As Short
        Dim colNameArray() As String = {"地名"}
        For j = 0 To colNameArray.Length - 1
            For i = 0 To LLLTable.Rows.Count - 1
                If LLLTable.Rows(i).Item(colNameArray(j)) = LocName Then
                    LLogLat(0) = LLLTable.Rows(i).Item("LocLog")
                    LLogLat(1) = LLLTable.Rows(i).Item("LocLat")
                    Return LLogLat
                End If
            Next i
        Next j
        ' Both values become -1000 when no row matches, including for an empty table.
        LLogLat(0) = -1000
        LLogLat(1) = -1000
        Return LLogLat
    End Function

End Class
