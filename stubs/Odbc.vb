' Stands in for the host CAD program's database library (DSCODBCCOMLib): a table "AstorRules.X"
' is the comma-separated file AstorRules/X.csv in the program's folder, a header line then rows.
Imports System.IO

Namespace DSCODBCCOMLib

    Public Class OdbcTable
        Private Rows As New List(Of String())
        Private ReadOnly Criteria As New Dictionary(Of Integer, String)
        Private Row As String()

        Public Sub SetCurrent(Table As String)
            Dim Folder As String = AppDomain.CurrentDomain.BaseDirectory
            Dim Lines() As String = File.ReadAllLines(Path.Combine(Folder, Path.Combine(Table.Split("."c))) & ".csv")
            Rows = Lines.Skip(1).Where(Function(Line) Line.Trim() <> "").Select(Function(Line) Line.Split(","c).Select(Function(Cell) Cell.Trim()).ToArray()).ToList()
            Criteria.Clear()
            Row = Nothing
        End Sub

        ''' <summary>Columns count from 1. A later criterion on the same column replaces the earlier.</summary>
        Public Sub AddSearchCriteria(Column As Integer, Value As Object)
            Criteria(Column) = CStr(Value)
        End Sub

        ''' <summary>Makes the first row that meets every criterion current; False when none does.</summary>
        Public Function Search() As Boolean
            Row = Rows.FirstOrDefault(Function(Cells) Criteria.All(Function(c) Cells(c.Key - 1) = c.Value))
            Return Row IsNot Nothing
        End Function

        Public Function GetAt(Column As Integer) As String
            If Row Is Nothing Then Throw New InvalidOperationException("no row found")
            Return Row(Column - 1)
        End Function
    End Class

End Namespace
