Imports DevComponents.DotNetBar

''' <summary>
''' Turns the rows of a DataSet's DMSMetadata table into a vertical form of labelled editors,
''' grouped under category bars. It later reads the edited values back as an XML document or as SQL
''' filter text.
''' </summary>
Public Class lorsadexMetadata
    ''' <summary>
    ''' Holds one clsParametru per non-deleted row, in table order, as a 1-based Collection. Each
    ''' item's CTRL points to the editor built for it, and Save, GetXMLParameters and GetFilters
    ''' read values back through it. It stays Nothing until InitMe runs, so Save and
    ''' GetXMLParameters need InitMe called first.
    ''' </summary>
    Private c As Collection
    Private mvarIdCapitol As Long
    Private mvarIdFisier As Long

    ''' <summary>
    ''' Running vertical offset: the bottom edge of the last editor or category bar. Each new
    ''' control is placed at crtHeight + 2, which leaves a 2-pixel gap, and then moves it down.
    ''' </summary>
    Private crtHeight As Long
    ''' <summary>
    ''' Running row number shown in front of each label, starting at 1 on every InitMe.
    ''' </summary>
    Private crtRow As Long = 1
    ''' <summary>
    ''' Last category header drawn. A new bar appears whenever the category differs from the
    ''' previous item's, so the same category in two separate runs of rows gets two bars.
    ''' </summary>
    Private crtCateg As String = ""
    Private mvarDictionarCapitolParametri As String
    Private mvarDictionarParametri As String
    Private mvarNomParametri As String


    Public Property DictionarCapitolParametri() As String
        Get
            DictionarCapitolParametri = mvarDictionarCapitolParametri
        End Get
        Set(ByVal value As String)
            mvarDictionarCapitolParametri = value
        End Set
    End Property

    Public Property DictionarParametri() As String
        Get
            DictionarParametri = mvarDictionarParametri
        End Get
        Set(ByVal value As String)
            mvarDictionarParametri = value
        End Set
    End Property

    Public Property IdCapitol() As Long
        Get
            IdCapitol = mvarIdCapitol
        End Get
        Set(ByVal value As Long)
            mvarIdCapitol = value
        End Set
    End Property

    Public Property NomParametri() As String
        Get
            NomParametri = mvarNomParametri
        End Get
        Set(ByVal value As String)
            mvarNomParametri = value
        End Set
    End Property

    ''' <summary>
    ''' Rebuilds the whole form. It first disposes the old controls, then copies the rows into c,
    ''' then lays out a header, label and editor for each item in order. Calling it again with a new
    ''' DataSet replaces both c and the controls.
    ''' </summary>
    Public Sub InitMe(ByVal ds As DataSet)
        Dim p As clsParametru, itm As Long
        Dim r As DataRow, t As DataTable

        c = New Collection
        crtRow = 1
        crtCateg = ""
        ' Disposing a child control removes it from its parent's Controls, so index 0 is always
        ' the next one and the loop ends when none are left.
        Do While Me.Controls.Count > 0
            Me.Controls(0).Dispose()
        Loop
        Me.Controls.Clear()
        Me.Controls.Clear()

        ' From here on any error skips only the failing statement. A missing column leaves that
        ' property as the new object had it, and a missing table makes the row loop fail without
        ' stopping the layout pass below.
        On Error Resume Next
        If Not ds Is Nothing Then
            'Umplem colectia c cu parametrii nomenclatoarului
            t = ds.Tables("DMSMetadata")

            For itm = 0 To t.Rows.Count - 1
                r = t.Rows(itm)
                ' Deleted rows are skipped because reading their fields throws.
                If r.RowState <> DataRowState.Deleted Then
                    p = New clsParametru()
                    With p
                        ' Null columns get fallbacks: 0 for ids and types, an empty string for
                        ' text, the 1/1/1900 date used throughout as the "no date" value, and a
                        ' height of 57.
                        .IdParametru = IIf(IsDBNull(r("IdTipDetaliu")), 0, r("IdTipDetaliu"))
                        .Denumire = IIf(IsDBNull(r("DenumireCamp")), "", r("DenumireCamp"))
                        .Tip = IIf(IsDBNull(r("IdTipCamp")), 0, r("IdTipCamp"))
                        .NoDecimalDigits = IIf(IsDBNull(r("NoDecimalDigits")), 0, r("NoDecimalDigits"))
                        .Valoare = IIf(IsDBNull(r("Valoare")), "", r("Valoare"))
                        .ValoareData = IIf(IsDBNull(r("ValoareData")), #1/1/1900#, r("ValoareData"))
                        .SQLSource = IIf(IsDBNull(r("SQLSource")), "", r("SQLSource"))
                        .Height = IIf(IsDBNull(r("Height")), 57, r("Height"))
                        .Categorie = IIf(IsDBNull(r("Categorie")), "", r("Categorie"))
                        ' List (3) and combo (5) items take their choices from a separate table
                        ' named after the id. For example, IdParametru 12 reads table
                        ' "DMSParameter_12".
                        If .Tip = 3 Or .Tip = 5 Then
                            .DataTable = ds.Tables("DMSParameter_" & .IdParametru.ToString)
                        End If
                    End With
                    c.Add(p)
                End If
            Next
            ds = Nothing
        End If

        ' Layout pass. Tip 1 becomes a text box, 2 an integer input, 3 a list view, 4 a date
        ' picker and 5 a combo. Any other Tip gets only a label, which does not move crtHeight, so
        ' the next row starts at the same height.
        If c.Count > 0 Then
            crtHeight = 0
            For itm = 1 To c.Count
                If crtCateg <> c(itm).Categorie Then
                    crtCateg = c(itm).Categorie
                    ' The item index keeps the bar names distinct, for example "Categ3" gives
                    ' "barCateg3".
                    AddCateg(crtCateg, "Categ" & itm)
                End If
                LoadLabel(c(itm))
                Select Case c(itm).Tip
                    Case 1
                        LoadTextBox(c(itm))
                    Case 2
                        LoadNumBox(c(itm))
                    Case 3
                        LoadListView(c(itm))
                    Case 4
                        LoadDTPicker(c(itm))
                    Case 5
                        LoadComboBox(c(itm))
                End Select
            Next
        End If
    End Sub

    ''' <summary>
    ''' Places the caption at x 0 on the same line as the editor that follows. It does not advance
    ''' crtHeight; the editor's bottom edge decides where the next row goes. Item 3 named Pret with
    ''' id 12 shows "3. Pret [12]".
    ''' </summary>
    Private Sub LoadLabel(ByVal p As clsParametru)
        Me.SuspendLayout()

        Dim l As New LabelX
        Me.Controls.Add(l)

        l.AutoSize = True
        l.Location = New System.Drawing.Point(0, crtHeight + 2)
        l.Name = "Label1"
        l.Size = New System.Drawing.Size(100, 16)
        l.TabIndex = 5
        l.Text = crtRow & ". " & p.Denumire & " [" & p.IdParametru & "]"
        crtRow += 1
        Me.ResumeLayout()
    End Sub

    ''' <summary>
    ''' Multi-line text editor that starts at x 110 and stretches to the right edge, anchored so it
    ''' widens with the form. Its height comes from p.Height, which is 57 when the column is null.
    ''' </summary>
    Private Sub LoadTextBox(ByVal p As clsParametru)
        Me.SuspendLayout()

        Dim t As New DevComponents.DotNetBar.Controls.TextBoxX

        t.Border.Class = "TextBoxBorder"
        t.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        t.AutoSize = True
        t.Location = New System.Drawing.Point(110, crtHeight + 2)
        t.Name = "txtItem" & p.IdParametru
        ' t.Left is already 110 from the Location above, so on a form 400 wide the box is 290
        ' wide.
        t.Size = New System.Drawing.Size(Me.Width - t.Left, p.Height)
        t.Text = p.Valoare
        t.Multiline = True
        t.ScrollBars = ScrollBars.Vertical
        t.BorderStyle = BorderStyle.Fixed3D
        t.Anchor = AnchorStyles.Left Or AnchorStyles.Top Or AnchorStyles.Right

        Me.Controls.Add(t)
        Me.ResumeLayout()

        p.CTRL = t
        ' Moves the layout cursor to this box's bottom edge, so the next row starts just below it.
        crtHeight = t.Height + t.Top
    End Sub

    ''' <summary>
    ''' Integer editor. The width set on the next lines is overridden to a fixed 150. Valoare goes
    ''' through CInt inside a Try, so a non-numeric or empty value leaves it at 0.
    ''' </summary>
    Private Sub LoadNumBox(ByVal p As clsParametru)
        Me.SuspendLayout()

        Dim t As New DevComponents.Editors.IntegerInput

        t.AutoSize = True
        t.Location = New System.Drawing.Point(110, crtHeight + 2)
        t.Name = "numItem" & p.IdParametru
        t.Size = New System.Drawing.Size(Me.Width - t.Left, 20)
        t.Width = 150
        t.Value = 0
        Try
            t.Value = CInt(p.Valoare)
        Catch ex As Exception
        End Try

        Me.Controls.Add(t)
        Me.ResumeLayout()

        p.CTRL = t
        crtHeight = t.Height + t.Top
    End Sub

    ''' <summary>
    ''' Drop-down editor filled from p.DataTable only when SQLSource is not empty. The stored
    ''' Valoare is then matched through SelectedValue. Under On Error Resume Next, a failed fill or
    ''' selection leaves the combo as it is instead of stopping the layout.
    ''' </summary>
    Private Sub LoadComboBox(ByVal p As clsParametru)
        On Error Resume Next
        Me.SuspendLayout()

        Dim t As New DevComponents.DotNetBar.Controls.ComboBoxEx
        t.DrawMode = DrawMode.OwnerDrawFixed
        t.FormattingEnabled = True
        t.ItemHeight = 14
        t.Location = New System.Drawing.Point(110, crtHeight + 2)
        t.Name = "Lorsadex_ComboBox1"
        t.Size = New System.Drawing.Size(Me.Width - t.Left, 20)
        t.Anchor = AnchorStyles.Left Or AnchorStyles.Top Or AnchorStyles.Right

        Me.Controls.Add(t)

        If p.SQLSource <> "" Then
            FillComboBox_From_Datatable(p.DataTable, t)
            t.Style = eDotNetBarStyle.StyleManagerControlled
            t.SelectedValue = p.Valoare
        End If
        Me.ResumeLayout()

        p.CTRL = t
        crtHeight = t.Height + t.Top
    End Sub

    ''' <summary>
    ''' Details-view list, 200 pixels high, filled from p.DataTable. The stored value is found by
    ''' item key "k" plus Valoare, so "7" looks up "k7".
    ''' </summary>
    Private Sub LoadListView(ByVal p As clsParametru)
        Dim t As New DevComponents.DotNetBar.Controls.ListViewEx

        Me.SuspendLayout()
        With t
            .Location = New System.Drawing.Point(110, crtHeight + 2)
            .Name = "ListView1"
            .Size = New System.Drawing.Size(Me.Width - t.Left, 200)
            .TabIndex = 0
            .UseCompatibleStateImageBehavior = False
            .Anchor = AnchorStyles.Left Or AnchorStyles.Top Or AnchorStyles.Right
            .FullRowSelect = True
            .HideSelection = False
            .View = View.Details
            .BorderStyle = Windows.Forms.BorderStyle.None
            .GridLines = True
        End With
        Me.Controls.Add(t)
        FillListview_From_Datatable(p.DataTable, t)

        ' When no item has that key, the lookup yields Nothing and the call throws. The Catch
        ' swallows this, so the list simply starts with nothing selected.
        Try
            t.Items("k" & p.Valoare).EnsureVisible()
            t.Items("k" & p.Valoare).Focused = True
            t.Items("k" & p.Valoare).Selected = True
        Catch ex As Exception
        End Try

        Me.ResumeLayout()

        p.CTRL = t
        crtHeight = t.Height + t.Top
    End Sub

    ''' <summary>
    ''' Date editor with a fixed width of 150 and a Monday-first calendar. It shows ValoareData,
    ''' which is 1/1/1900 when the column was null.
    ''' </summary>
    Private Sub LoadDTPicker(ByVal p As clsParametru)
        On Error Resume Next

        Me.SuspendLayout()
        Dim t As New DevComponents.Editors.DateTimeAdv.DateTimeInput()

        t.BackgroundStyle.Class = "DateTimeInputBackground"
        t.BackgroundStyle.CornerType = eCornerType.Square
        t.ButtonDropDown.Shortcut = eShortcut.AltDown
        t.ButtonDropDown.Visible = True
        t.IsPopupCalendarOpen = False
        t.MonthCalendar.AnnuallyMarkedDates = New Date() {}
        t.MonthCalendar.BackgroundStyle.CornerType = eCornerType.Square
        t.MonthCalendar.CalendarDimensions = New System.Drawing.Size(1, 1)
        t.MonthCalendar.ClearButtonVisible = True
        t.MonthCalendar.CommandsBackgroundStyle.BackColor2SchemePart = eColorSchemePart.BarBackground2
        t.MonthCalendar.CommandsBackgroundStyle.BackColorGradientAngle = 90
        t.MonthCalendar.CommandsBackgroundStyle.BackColorSchemePart = eColorSchemePart.BarBackground
        t.MonthCalendar.CommandsBackgroundStyle.BorderTop = eStyleBorderType.Solid
        t.MonthCalendar.CommandsBackgroundStyle.BorderTopColorSchemePart = eColorSchemePart.BarDockedBorder
        t.MonthCalendar.CommandsBackgroundStyle.BorderTopWidth = 1
        t.MonthCalendar.CommandsBackgroundStyle.CornerType = eCornerType.Square
        t.MonthCalendar.DisplayMonth = New Date(2012, 10, 1, 0, 0, 0, 0)
        t.MonthCalendar.FirstDayOfWeek = DayOfWeek.Monday
        t.MonthCalendar.MarkedDates = New Date() {}
        t.MonthCalendar.MonthlyMarkedDates = New Date() {}
        t.MonthCalendar.NavigationBackgroundStyle.BackColor2SchemePart = eColorSchemePart.PanelBackground2
        t.MonthCalendar.NavigationBackgroundStyle.BackColorGradientAngle = 90
        t.MonthCalendar.NavigationBackgroundStyle.BackColorSchemePart = eColorSchemePart.PanelBackground
        t.MonthCalendar.NavigationBackgroundStyle.CornerType = eCornerType.Square
        t.MonthCalendar.TodayButtonVisible = True
        t.MonthCalendar.WeeklyMarkedDays = New DayOfWeek() {}
        t.Style = eDotNetBarStyle.StyleManagerControlled
        t.TabIndex = 4
        t.Width = 150

        t.Location = New System.Drawing.Point(110, crtHeight + 2)
        t.Name = "dtpItem" & p.IdParametru
        t.Size = New System.Drawing.Size(t.Width, 20)

        t.Value = p.ValoareData
        t.Format = DevComponents.Editors.eDateTimePickerFormat.Short
        Me.Controls.Add(t)
        Me.ResumeLayout()

        p.CTRL = t
        crtHeight = t.Height + t.Top

    End Sub

    ''' <summary>
    ''' Copies each editor's current value back into its clsParametru, builds the same XML as
    ''' GetXMLParameters and parses it with LoadXml, which throws on malformed markup. The IdFisier
    ''' argument is kept in mvarIdFisier. It returns True whenever it runs to the end.
    ''' </summary>
    Public Function Save(ByVal IdFisier As Long) As Boolean
        Dim p As clsParametru, itm As Long

        ' With no items nothing is read, and the call counts as successful.
        If c.Count = 0 Then
            Save = True
            Exit Function
        End If

        mvarIdFisier = IdFisier

        Dim xmlData As String = "<xform>"

        For itm = 1 To c.Count
            p = c(itm)
            Select Case p.Tip
                Case 1
                    p.Valoare = p.CTRL.Text
                    p.ValoareData = #1/1/1900#
                Case 2
                    Dim num As DevComponents.Editors.IntegerInput
                    num = p.CTRL
                    p.Valoare = num.Value
                    p.ValoareData = #1/1/1900#
                Case 3
                    Dim tb As DevComponents.DotNetBar.Controls.ListViewEx
                    tb = p.CTRL
                    p.Valoare = 0
                    p.ValoareData = #1/1/1900#
                    ' Here the value comes from the focused item's Tag, while GetXMLParameters and
                    ' GetFilters take the first selected item. These can differ if focus and
                    ' selection have been moved apart.
                    If tb.SelectedItems.Count > 0 Then
                        If tb.FocusedItem Is Nothing = False Then
                            p.Valoare = tb.FocusedItem.Tag
                            p.ValoareData = #1/1/1900#
                        End If
                    End If

                Case 4
                    Dim tb As DevComponents.Editors.DateTimeAdv.DateTimeInput
                    tb = p.CTRL
                    If tb.IsEmpty = True Then
                        ' An empty picker is written as the 1900 value instead of being left out.
                        ' "\/" forces a literal slash whatever the culture's date separator, so
                        ' Valoare is always day/month/year.
                        p.Valoare = "01/01/1900"
                        p.ValoareData = #1/1/1900#
                    Else
                        p.Valoare = Format(tb.Value, "dd\/MM\/yyyy")
                        p.ValoareData = tb.Value
                    End If
                Case 5
                    Dim tb As DevComponents.DotNetBar.Controls.ComboBoxEx
                    tb = p.CTRL
                    p.Valoare = 0
                    p.ValoareData = #1/1/1900#
                    If tb.SelectedItem Is Nothing = False Then
                        p.Valoare = tb.SelectedValue
                        p.ValoareData = #1/1/1900#
                    End If
                Case Else
            End Select

            createNode(p, xmlData)
        Next
        xmlData += "</xform>"
        Dim xmlDoc As New Xml.XmlDocument()
        xmlDoc.LoadXml(xmlData)

        Save = True
    End Function


    ''' <summary>
    ''' Gives back the current form values as a document shaped like xform &gt; Parametru
    ''' (IdTipDetaliu, Valoare, ValoareData), one per item in c. With no items it returns a document
    ''' with no root element. It also writes the read values into each clsParametru, just as Save
    ''' does.
    ''' </summary>
    Public Function GetXMLParameters() As Xml.XmlDocument
        If c.Count = 0 Then
            Return New Xml.XmlDocument
        End If

        Dim p As clsParametru, itm As Long

        Dim xmlData As String = "<xform>"

        For itm = 1 To c.Count
            p = c(itm)
            Select Case p.Tip
                Case 1
                    p.Valoare = p.CTRL.Text
                    p.ValoareData = #1/1/1900#
                Case 2
                    Dim num As DevComponents.Editors.IntegerInput
                    num = p.CTRL
                    p.Valoare = num.Value
                    p.ValoareData = #1/1/1900#
                Case 3
                    Dim tb As DevComponents.DotNetBar.Controls.ListViewEx
                    tb = p.CTRL
                    p.Valoare = 0
                    p.ValoareData = #1/1/1900#
                    If tb.SelectedItems.Count > 0 Then
                        If tb.SelectedItems(0) Is Nothing = False Then
                            p.Valoare = tb.SelectedItems(0).Tag
                            p.ValoareData = #1/1/1900#
                        End If
                    End If

                Case 4
                    Dim tb As DevComponents.Editors.DateTimeAdv.DateTimeInput
                    tb = p.CTRL
                    If tb.IsEmpty = True Then
                        p.Valoare = "01/01/1900"
                        p.ValoareData = #1/1/1900#
                    Else
                        p.Valoare = Format(tb.Value, "dd\/MM\/yyyy")
                        p.ValoareData = tb.Value
                    End If
                Case 5
                    Dim tb As DevComponents.DotNetBar.Controls.ComboBoxEx
                    tb = p.CTRL
                    p.Valoare = 0
                    p.ValoareData = #1/1/1900#
                    If tb.SelectedItem Is Nothing = False Then
                        p.Valoare = tb.SelectedValue
                        p.ValoareData = #1/1/1900#
                    End If
                Case Else
            End Select

            createNode(p, xmlData)
        Next
        xmlData += "</xform>"
        Dim xmlDoc As New Xml.XmlDocument()
        xmlDoc.LoadXml(xmlData)

        Return xmlDoc
    End Function

    ''' <summary>
    ''' Appends one Parametru element to the string passed by reference. SecurityElement.Escape
    ''' turns &lt;, &gt;, &amp;, quotes and apostrophes in Valoare into entities, so LoadXml can
    ''' parse free text. ValoareData is written month-first (MM/dd/yyyy), while dates in Valoare are
    ''' day-first.
    ''' </summary>
    Private Sub createNode(ByVal p As clsParametru, ByRef xmlData As String)
        xmlData += "<Parametru>"
        xmlData += "<IdTipDetaliu>" & p.IdParametru & "</IdTipDetaliu>"
        xmlData += "<Valoare>" & System.Security.SecurityElement.Escape(p.Valoare) & "</Valoare>"
        xmlData += "<ValoareData>" & Format(p.ValoareData, "MM\/dd\/yyyy") & "</ValoareData>"


        xmlData += "</Parametru>"

    End Sub

    ''' <summary>
    ''' Builds SQL text that returns the IdFisier values matching every filled-in editor. Each one
    ''' becomes a derived table X&lt;id&gt; over DM_Metadate, joined on IdFisier to the one before.
    ''' For ids 4 and 9 the result is: Select distinct X9.IdFisier From (... IdTipDetaliu = 4 ...)
    ''' X4 Inner Join (... IdTipDetaliu = 9 ...) X9 on X9.IdFisier = X4.IdFisier. It returns an
    ''' empty string when nothing is filled.
    ''' </summary>
    Public Function GetFilters() As String
        Dim p As clsParametru, itm As Long, Filters As String = ""
        Dim PrevIdParam As Long

        ' c is Nothing until InitMe has run; then the result is an empty string.
        If Not c Is Nothing Then
            If c.Count > 0 Then
                For itm = 1 To c.Count
                    p = c(itm)
                    Select Case p.Tip
                        Case 1
                            p.Valoare = p.CTRL.Text
                            p.ValoareData = #1/1/1900#
                        Case 2
                            Dim num As DevComponents.Editors.IntegerInput
                            num = p.CTRL
                            ' An integer of 0 counts as "no filter". Empty lists, combos and dates
                            ' also give "" here, so they add no join.
                            p.Valoare = IIf(num.Value = 0, "", num.Value)
                            p.ValoareData = #1/1/1900#
                        Case 3
                            Dim tb As DevComponents.DotNetBar.Controls.ListViewEx
                            tb = p.CTRL
                            p.Valoare = ""
                            p.ValoareData = #1/1/1900#
                            If tb.SelectedItems.Count > 0 Then
                                If tb.SelectedItems(0) Is Nothing = False Then
                                    p.Valoare = tb.SelectedItems(0).Tag
                                    p.ValoareData = #1/1/1900#
                                End If
                            End If

                        Case 4
                            Dim tb As DevComponents.Editors.DateTimeAdv.DateTimeInput
                            tb = p.CTRL
                            If tb.IsEmpty = True Then
                                p.Valoare = ""
                                p.ValoareData = #1/1/1900#
                            Else
                                p.Valoare = Format(tb.Value, "dd\/MM\/yyyy")
                                p.ValoareData = tb.Value
                            End If
                        Case 5
                            Dim tb As DevComponents.DotNetBar.Controls.ComboBoxEx
                            tb = p.CTRL
                            p.Valoare = ""
                            p.ValoareData = #1/1/1900#
                            If tb.SelectedItem Is Nothing = False Then
                                p.Valoare = tb.SelectedValue
                                p.ValoareData = #1/1/1900#
                            End If
                        Case Else
                    End Select

                    If p.Valoare <> "" Then
                        ' The value sits between doubled single quotes. These yield one quote only
                        ' when this text is itself placed inside a quoted SQL string. Only the
                        ' first block has no "on" clause; each later block joins to the block
                        ' added just before it, through PrevIdParam.
                        Filters += IIf(Filters = "", "", vbNewLine & " Inner Join ") & vbNewLine & " ( Select dp.IdFisier " & vbNewLine & "   From DM_Metadate dp (nolock) " & vbNewLine & "   Where dp.Vizibil = -1 And dp.IdTipDetaliu = " & p.IdParametru & " And dp.Valoare = ''" & Formatare_String(p.Valoare) & "''" & ") X" & p.IdParametru & IIf(Filters = "", "", " on X" & p.IdParametru & ".IdFisier = X" & PrevIdParam & ".IdFisier")
                        PrevIdParam = p.IdParametru
                    End If
                Next
                ' Every block is joined on IdFisier, so selecting it from the last alias gives the
                ' same ids as any other alias.
                Filters = IIf(Filters = "", "", " Select distinct X" & PrevIdParam & ".IdFisier From " & vbNewLine) & Filters
            End If
        End If
        Return Filters
    End Function

    ''' <summary>
    ''' Draws a full-width, 17-pixel bar that carries the category text, at the current layout
    ''' height, and then moves crtHeight below it. Setting Parent adds the bar to this control's
    ''' Controls. BeginInit and EndInit wrap the property setup so the bar applies it all at once.
    ''' </summary>
    Private Sub AddCateg(ByVal Categorie As String, ByVal CategName As String)
        Dim Bar1 As New DevComponents.DotNetBar.Bar
        Dim Categ1 As New DevComponents.DotNetBar.LabelItem
        CType(Bar1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()

        ' Categ1
        Categ1.Name = "lbl" & CategName
        Categ1.Text = Categorie

        ' Bar1
        Bar1.AntiAlias = True
        Bar1.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Bar1.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Categ1})
        Bar1.Location = New System.Drawing.Point(0, crtHeight + 2)
        Bar1.Name = "bar" & CategName
        Bar1.RoundCorners = False
        Bar1.Size = New System.Drawing.Size(Me.Width, 17)
        Bar1.Stretch = True
        Bar1.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Bar1.TabIndex = 0
        Bar1.TabStop = False
        Bar1.Text = ""
        Bar1.Parent = Me

        CType(Bar1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        crtHeight = Bar1.Height + Bar1.Top

    End Sub

End Class
