Module modFunctii
    ''' <summary>
    ''' Prima coloana a tabelei este valoarea: cheia "k" & valoare si Tag-ul fiecarui rand.
    ''' </summary>
    Public Sub FillListview_From_Datatable(ByVal dt As DataTable, ByVal lst As ListView)
        lst.Columns.Clear()
        lst.Items.Clear()
        For Each col As DataColumn In dt.Columns
            lst.Columns.Add(col.ColumnName, 120)
        Next
        For Each r As DataRow In dt.Rows
            Dim itm As ListViewItem = lst.Items.Add("k" & r(0).ToString, r(0).ToString, -1)
            itm.Tag = r(0).ToString
            For i As Integer = 1 To dt.Columns.Count - 1
                itm.SubItems.Add(r(i).ToString)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Valoarea este prima coloana, textul afisat a doua (sau prima, daca este singura); nimic nu ramane selectat.
    ''' </summary>
    Public Sub FillComboBox_From_Datatable(ByVal dt As DataTable, ByVal cmb As ComboBox)
        cmb.DisplayMember = dt.Columns(Math.Min(1, dt.Columns.Count - 1)).ColumnName
        cmb.ValueMember = dt.Columns(0).ColumnName
        cmb.DataSource = dt
        cmb.SelectedIndex = -1
    End Sub

    ''' <summary>
    ''' Filtrul de cautare este textul unui literal SQL, deci apostroful valorii se dubleaza de doua ori.
    ''' </summary>
    Public Function Formatare_String(ByVal Valoare As String) As String
        Return Valoare.Replace("'", "''''")
    End Function
End Module
