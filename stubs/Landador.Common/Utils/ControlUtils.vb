' Working replacement for the maker's Landador.Common library (control helpers), written from its callers.
Imports System.Text.RegularExpressions

Namespace Utils

    Public NotInheritable Class ControlUtils

        ''' <summary>Binds the combo to the table: value = first column (ID), text = second column.</summary>
        Public Shared Sub SetDataSourceCombo(cmb As ComboBox, table As DataTable)
            cmb.DataSource = Nothing
            cmb.ValueMember = table.Columns(0).ColumnName
            cmb.DisplayMember = table.Columns(Math.Min(1, table.Columns.Count - 1)).ColumnName
            cmb.DataSource = table
        End Sub

        ''' <summary>Fills the combo items with the text column, in row order (item index = row index).</summary>
        Public Shared Sub LoadComboBox(cmb As ComboBox, table As DataTable)
            Dim col As Integer = Math.Min(1, table.Columns.Count - 1)
            cmb.DataSource = Nothing
            cmb.Items.Clear()
            For Each r As DataRow In table.Rows
                cmb.Items.Add(Convert.ToString(r(col)))
            Next
        End Sub

        ''' <summary>first and its numbered siblings under parent (lbl0, lbl1, ...), in number order.</summary>
        Public Shared Function GetControlList(Of T As Control)(parent As Control, first As T) As List(Of T)
            Dim m As Match = Regex.Match(first.Name, "^(.*?)(\d+)$")
            Dim list As New List(Of T) From {first}
            If Not m.Success Then Return list
            Dim n As Integer = Integer.Parse(m.Groups(2).Value) + 1
            Do
                Dim c As T = parent.Controls.Find(m.Groups(1).Value & n, True).OfType(Of T)().FirstOrDefault()
                If c Is Nothing Then Exit Do
                list.Add(c)
                n += 1
            Loop
            Return list
        End Function

    End Class

End Namespace
