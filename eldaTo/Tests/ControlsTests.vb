' The user controls as the client hosts them: on a shown form, fed what the DMS service answers.
Public Class ControlsTests

    ' Rows of "DMSMetadata": {IdTipDetaliu, IdTipCamp, Valoare, ValoareData}; list (3) and combo (5)
    ' fields get a "DMSParameter_<Id>" table whose first column is the stored value.
    Private Shared Function Raspuns(ByVal ParamArray campuri()() As Object) As DataSet
        ' Builds a DataSet shaped like the service's answer, one DMSMetadata row per field array
        ' {IdTipDetaliu, IdTipCamp, Valoare, ValoareData}, plus a value table for each list or
        ' combo field.
        Dim ds As New DataSet, t As DataTable = ds.Tables.Add("DMSMetadata")
        For Each n As String In "IdTipDetaliu,DenumireCamp,IdTipCamp,NoDecimalDigits,Valoare,ValoareData,SQLSource,Height,Categorie".Split(","c)
            ' Column types follow the name: ValoareData is Date, names starting with "Id" plus
            ' NoDecimalDigits and Height are Integer, and everything else is String, so Valoare is
            ' text even for numeric fields.
            t.Columns.Add(n, If(n = "ValoareData", GetType(Date), If(n.StartsWith("Id") OrElse n = "NoDecimalDigits" OrElse n = "Height", GetType(Integer), GetType(String))))
        Next
        For Each c As Object() In campuri
            Dim lista As Boolean = c(1) = 3 OrElse c(1) = 5
            ' DenumireCamp becomes "Camp" & Id, NoDecimalDigits is 0, Height is null and Categorie
            ' is "General". SQLSource is filled only for types 3 and 5: {3, 3, "2", DBNull} gives
            ' 3, "Camp3", 3, 0, "2", null, "SELECT Id, Denumire FROM X", null, "General".
            t.Rows.Add(c(0), "Camp" & c(0), c(1), 0, c(2), c(3), If(lista, "SELECT Id, Denumire FROM X", DBNull.Value), DBNull.Value, "General")
            If lista Then
                ' Named after the field id, for example DMSParameter_5. Its two rows carry the
                ' stored values "1" and "2" in the first column.
                Dim p As DataTable = ds.Tables.Add("DMSParameter_" & c(0))
                p.Columns.Add("Id")
                p.Columns.Add("Denumire")
                p.Rows.Add("1", "Unu")
                p.Rows.Add("2", "Doi")
            End If
        Next
        Return ds
    End Function

    ''' <summary>
    ''' The control is placed on a form that is already shown before InitMe runs. DoEvents then
    ''' handles the queued window messages before the step inspects it, and Using disposes the form
    ''' once the step returns.
    ''' </summary>
    Private Shared Sub Arata(ByVal ds As DataSet, ByVal pas As Action(Of lorsadexMetadata))
        Using f As New Form With {.Width = 640, .Height = 640}
            Dim m As New lorsadexMetadata With {.Dock = DockStyle.Fill}
            f.Controls.Add(m)
            f.Show()
            m.InitMe(ds)
            Application.DoEvents()
            pas(m)
        End Using
    End Sub

    ''' <summary>
    ''' Flattens every Parametru node into "Id=Valoare|ValoareData", joined with ";" in document
    ''' order, so one string comparison checks all fields at once.
    ''' </summary>
    Private Shared Function Valori(ByVal m As lorsadexMetadata) As String
        Return String.Join(";", m.GetXMLParameters().SelectNodes("//Parametru").Cast(Of Xml.XmlNode)().Select(
            Function(p) p("IdTipDetaliu").InnerText & "=" & p("Valoare").InnerText & "|" & p("ValoareData").InnerText))
    End Function

    <Fact>
    Public Sub ConfigFormShowsItsBarAndExitAsksToClose()
        Using f As New Form
            Dim c As New lorsadexConfigMetadate, inchide As Boolean
            AddHandler c.CloseForm, Sub() inchide = True
            f.Controls.Add(c)
            f.Show()
            Dim butoane = c.Controls.OfType(Of ToolStrip)().SelectMany(Function(b) b.Items.OfType(Of ToolStripButton)()).ToList()
            ' Exactly these three buttons must be found across all ToolStrips. Sorting the names
            ' makes their order on the bar irrelevant.
            Assert.Equal("cmdExit,cmdRefreshFileVerEX,cmdSave", String.Join(",", butoane.Select(Function(b) b.Name).OrderBy(Function(s) s)))
            Assert.All(butoane, Sub(b) Assert.NotNull(b.Image))
            butoane.First(Function(b) b.Name = "cmdExit").PerformClick()
            Assert.True(inchide)
        End Using
    End Sub

    <Fact>
    Public Sub ConfigSaysWhyItCouldNotLoad()
        ' Port 0 lets the OS pick a free port, and the listener is stopped at once, so the URL
        ' points at a local port where nothing listens and the service call cannot connect.
        Dim sonda As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        sonda.Start()
        Dim url As String = "http://127.0.0.1:" & CType(sonda.LocalEndpoint, Net.IPEndPoint).Port & "/DMS.asmx"
        sonda.Stop()
        Dim mesaje As New Collections.Generic.List(Of String)
        ' The timer ticks on the UI thread while a message box's modal loop pumps. Each box found
        ' by type name has its caption recorded and is closed, so the test expects exactly one box
        ' captioned "Metadate".
        Using f As New Form, t As New Timer With {.Interval = 100}
            AddHandler t.Tick, Sub()
                                   For Each m As Form In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.GetType().Name = "MessageBoxForm").ToList()
                                       mesaje.Add(m.Text)
                                       m.Close()
                                   Next
                               End Sub
            Dim c As New lorsadexConfigMetadate
            f.Controls.Add(c)
            f.Show()
            t.Start()
            c.InitMetadate(New MTOM_Library.MtomWebService.MTOM With {.Url = url})
        End Using
        Assert.Equal({"Metadate"}, mesaje)
    End Sub

    <Fact>
    Public Sub SqlStringKeepsTextOnlyOnOK()
        For Each buton As String In {"OK", "Cancel"}
            Using f As New frmSQLString
                ' ShowDialog blocks, so the button is clicked from the tick. Stopping the timer
                ' first means it clicks only once.
                Dim t As New Timer With {.Interval = 100}
                AddHandler t.Tick, Sub()
                                       t.Stop()
                                       f.Controls.OfType(Of Button)().First(Function(b) b.Text = buton).PerformClick()
                                   End Sub
                t.Start()
                f.ShowDialog()
                t.Dispose()
                ' Cancel is False only after OK, and True after the Cancel button.
                Assert.Equal(buton = "Cancel", f.Cancel)
            End Using
        Next
    End Sub

    <Fact>
    Public Sub XmlEscapeKeepsEveryCharacter()
        ' The text holds >, <>, ' and &, which all need care inside XML.
        Dim sql As String = "SELECT Id FROM T WHERE Id > 0 AND N <> 'a&b'"
        Dim esc As String = New lorsadexConfigMetadate().XML_EscapeCharacters(sql)
        Assert.StartsWith("SELECT Id FROM T WHERE Id &gt; 0", esc)
        ' Wrapping the escaped text in an element and reading Value back must return the original
        ' string, so every character survives the round trip.
        Assert.Equal(sql, Xml.Linq.XElement.Parse("<SQLSource>" & esc & "</SQLSource>").Value)
    End Sub

    <Fact>
    Public Sub MetadataShowsSavedValuesAndGivesEachTypeItsParameter()
        ' One field of each type 1 to 5: text "vechi", integer "7", list value "2", date 5 March
        ' 2024 given only in ValoareData, and combo value "1".
        Dim ds As DataSet = Raspuns({1, 1, "vechi", DBNull.Value}, {2, 2, "7", DBNull.Value}, {3, 3, "2", DBNull.Value},
                                  {4, 4, DBNull.Value, #3/5/2024#}, {5, 5, "1", DBNull.Value})
        Arata(ds, Sub(m)
                      Dim txt = m.Controls.OfType(Of TextBoxX)().Single(), lst = m.Controls.OfType(Of ListViewEx)().Single()
                      Dim cmb = m.Controls.OfType(Of ComboBoxEx)().Single()
                      Assert.Equal("vechi", txt.Text)
                      ' List items are keyed "k" & value, so the stored "2" selects key "k2".
                      Assert.Equal("k2", lst.SelectedItems(0).Name)
                      Assert.Equal("1", cmb.SelectedValue)
                      ' Unset dates read 01/01/1900. For the date field both parts carry the date:
                      ' Valoare is day-first ("05/03/2024") and ValoareData month-first
                      ' ("03/05/2024").
                      Assert.Equal("1=vechi|01/01/1900;2=7|01/01/1900;3=2|01/01/1900;4=05/03/2024|03/05/2024;5=1|01/01/1900", Valori(m))

                      ' The & and < test that the XML returned by GetXMLParameters gives the raw
                      ' text back unchanged.
                      txt.Text = "A & B <C>"
                      m.Controls.OfType(Of DevComponents.Editors.IntegerInput)().Single().Value = 42
                      lst.SelectedItems.Clear()
                      m.Controls.OfType(Of DevComponents.Editors.DateTimeAdv.DateTimeInput)().Single().Value = #1/1/1900#
                      cmb.SelectedIndex = -1
                      ' A cleared list and a combo with no selection both yield "0", and the
                      ' 1/1/1900 date yields 01/01/1900 in both parts.
                      Assert.Equal("1=A & B <C>|01/01/1900;2=42|01/01/1900;3=0|01/01/1900;4=01/01/1900|01/01/1900;5=0|01/01/1900", Valori(m))
                  End Sub)
    End Sub

    <Fact>
    Public Sub FiltersJoinFilledFieldsAndQuoteApostrophes()
        ' Field 1 is empty, while fields 2 and 6 hold text, one of them with an apostrophe.
        Arata(Raspuns({1, 1, "", DBNull.Value}, {2, 1, "O'Brien", DBNull.Value}, {6, 1, "x", DBNull.Value}),
              Sub(m)
                  Dim filtru As String = m.GetFilters()
                  ' The query starts from the alias of the last filled field (X6) and joins the
                  ' earlier one on IdFisier. The empty field 1 contributes no condition.
                  Assert.StartsWith(" Select distinct X6.IdFisier From ", filtru)
                  Assert.DoesNotContain("IdTipDetaliu = 1 ", filtru)
                  Assert.Contains(" Inner Join ", filtru)
                  Assert.Contains(") X6 on X6.IdFisier = X2.IdFisier", filtru)
                  ' The filter is the text of a string literal: with '' read as ' it selects O'Brien.
                  Assert.Contains("dp.IdTipDetaliu = 2 And dp.Valoare = 'O''Brien')", filtru.Replace("''", "'"))
                  For Each t In m.Controls.OfType(Of TextBoxX)()
                      t.Text = ""
                  Next
                  ' When every text field is blank, no filter is produced at all.
                  Assert.Equal("", m.GetFilters())
              End Sub)
    End Sub
End Class
