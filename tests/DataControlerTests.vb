Imports System.IO
Imports DeviceApplication1

Public Class DataControlerTests
    Private ReadOnly clsDC As New classDataControler

    <Fact>
    Public Sub SearchLLLTakesTheFirstMatchOrMinus1000()
        ' SearchLLL takes the place name from 地名 and the coordinates from LocLog and LocLat, all
        ' held here as text.
        Dim table As New DataTable("LLL")
        table.Columns.Add("地名")
        table.Columns.Add("LocLog")
        table.Columns.Add("LocLat")
        table.Rows.Add("甲", "10.5", "20.25")
        ' A second row with the same name but other coordinates shows that the first match wins.
        table.Rows.Add("甲", "11", "21")
        Assert.Equal(New Double() {10.5, 20.25}, clsDC.SearchLLL("甲", table))
        ' A name with no row gives -1000 for both values rather than Nothing.
        Assert.Equal(New Double() {-1000, -1000}, clsDC.SearchLLL("乙", table))
    End Sub

    <Fact>
    Public Sub XMLLoaderGivesNothingWithoutTheTable()
        Dim path As String = System.IO.Path.GetTempFileName()
        ' The XML holds only an Other table, so there is no LLL table to return.
        File.WriteAllText(path, "<NewDataSet><Other><A>1</A></Other></NewDataSet>")
        Assert.Null(clsDC.XMLLoader(path))
        File.Delete(path)
    End Sub

    <Fact>
    Public Sub RegWriterChangesTheFirstRowOnly()
        Dim path As String = System.IO.Path.GetTempFileName()
        ' Copies REG.XML from the working directory and appends a second LLL row, so the first row
        ' can be told apart from the rest.
        File.WriteAllText(path, File.ReadAllText("REG.XML").Replace("</NewDataSet>", "  <LLL>" & vbLf & "    <Reg>x</Reg>" & vbLf & "    <Act>y</Act>" & vbLf & "  </LLL>" & vbLf & "</NewDataSet>"))
        clsDC.RegWriter(path, "12345678", "87654321")
        Dim table As DataTable = clsDC.XMLLoader(path)
        Assert.Equal({"12345678", "87654321"}, table.Rows(0).ItemArray)
        Assert.Equal({"x", "y"}, table.Rows(1).ItemArray)
        File.Delete(path)
    End Sub
End Class
