''' <summary>
''' A settings panel that loads metadata field definitions from the web service into a grid, lets
''' the user edit, add and delete them, and sends the changes back as one XML string. InitMetadate
''' must run first: it stores the service, builds the grid's columns and fills one row per record,
''' storing each record's IdTipDetaliu in the row's Tag. Edits negate that Tag so a negative value
''' marks a changed row, and deleted rows' ids collect in colDelRows. Saving emits rows whose Tag is
''' zero, negative or unset as Fisier entries and deleted ids as Sterge entries, then clears the
''' columns and reloads. Because InitMetadate adds columns every time, callers clear the columns
''' before calling it again.
''' </summary>
Public Class lorsadexConfigMetadate
    Event CloseForm()


    ''' <summary>
    ''' True while InitMetadate fills cells, so grdMetadate_CellValueChanged does not mark loaded
    ''' rows as changed.
    ''' </summary>
    Dim isInLoad As Boolean
    ''' <summary>
    ''' Positive IdTipDetaliu values of rows the user deleted, sent as Sterge entries on save;
    ''' InitMetadate replaces it with an empty collection, so a reload discards pending deletions.
    ''' </summary>
    Dim colDelRows As Collection
    ''' <summary>
    ''' Set by InitMetadate and reused by save and refresh, which fail if InitMetadate has not run.
    ''' </summary>
    Dim WebService As MTOM_Library.MtomWebService.MTOM

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        colDelRows = New Collection

    End Sub

    Public Sub InitMetadate(ByVal ws As MTOM_Library.MtomWebService.MTOM)
        Try
            WebService = ws
            ' Starting a new collection here means deletions made before a refresh or a successful
            ' save are not carried over.
            colDelRows = New Collection
            ' Tables(0) and Tables(1) feed the Category and Type lists by Id, and Tables(2) holds
            ' the rows shown in the grid.
            Dim WsRes As DataSet = WebService.DMS_GetNomMetadate()

            ' coloana ID
            Dim numID As New DevComponents.DotNetBar.Controls.DataGridViewLabelXColumn
            numID.HeaderText = "ID"
            numID.Name = "numID"
            Me.grdMetadate.Columns.Add(numID)

            ' coloana cod categorie
            Dim cmbCateg As New DevComponents.DotNetBar.Controls.DataGridViewComboBoxExColumn
            cmbCateg.HeaderText = "Category"
            cmbCateg.Name = "cmbCateg"
            cmbCateg.MaxDropDownItems = 4
            cmbCateg.DataSource = WsRes.Tables(0)
            cmbCateg.DisplayMember = "Denumire"
            cmbCateg.ValueMember = "Id"
            cmbCateg.DropDownStyle = ComboBoxStyle.DropDownList
            Me.grdMetadate.Columns.Add(cmbCateg)

            ' coloana cod tip metadata
            Dim cmbTip As New DevComponents.DotNetBar.Controls.DataGridViewComboBoxExColumn
            cmbTip.HeaderText = "Type"
            cmbTip.Name = "cmbTip"
            cmbTip.MaxDropDownItems = 4
            cmbTip.DataSource = WsRes.Tables(1)
            cmbTip.DisplayMember = "Denumire"
            cmbTip.ValueMember = "Id"
            cmbTip.DropDownStyle = ComboBoxStyle.DropDownList
            Me.grdMetadate.Columns.Add(cmbTip)

            ' coloana denumire camp
            Dim txtDenumire As New DevComponents.DotNetBar.Controls.DataGridViewTextBoxDropDownColumn
            txtDenumire.HeaderText = "Name"
            txtDenumire.Name = "txtDenumire"
            Me.grdMetadate.Columns.Add(txtDenumire)

            ' coloana no decimals
            Dim numNoDigits As New DevComponents.DotNetBar.Controls.DataGridViewIntegerInputColumn
            numNoDigits.HeaderText = "Decimal digits no."
            numNoDigits.Name = "numNoDigits"
            numNoDigits.InputHorizontalAlignment = DevComponents.Editors.eHorizontalAlignment.Right
            Me.grdMetadate.Columns.Add(numNoDigits)

            ' coloana buton
            Dim cmdSQL As New DevComponents.DotNetBar.Controls.DataGridViewButtonXColumn
            cmdSQL.HeaderText = "SQL string"
            cmdSQL.Name = "cmdSQL"
            cmdSQL.Text = "SQL string"
            cmdSQL.UseColumnTextForButtonValue = True
            cmdSQL.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
            ' Columns are added in a fixed order (ID 0, Category 1, Type 2, Name 3, digits 4, SQL
            ' 5), and grdMetadate_CellContentClick relies on the SQL button being index 5.
            Me.grdMetadate.Columns.Add(cmdSQL)

            ' incarcare structura
            Dim dtNom As DataTable = WsRes.Tables(2)
            Dim dr As DataRow

            ' All rows are created up front and then filled by index, so a Deleted source row is
            ' skipped but still leaves an empty grid row.
            Me.grdMetadate.Rows.Add(dtNom.Rows.Count)

            isInLoad = True
            For i = 0 To dtNom.Rows.Count - 1
                dr = dtNom.Rows(i)

                If dr.RowState = DataRowState.Deleted Then Continue For

                Me.grdMetadate.Rows(i).Cells("numID").Value = dr("IdTipDetaliu")
                Me.grdMetadate.Rows(i).Cells("cmbCateg").Value = dr("IdCategorie")
                Me.grdMetadate.Rows(i).Cells("cmbTip").Value = dr("IdTipCamp")
                Me.grdMetadate.Rows(i).Cells("txtDenumire").Value = dr("DenumireCamp")
                Me.grdMetadate.Rows(i).Cells("numNoDigits").Value = dr("NoDecimalDigits")
                ' The SQL text sits in the button cell's Tag instead of a visible value; the click
                ' handler edits it and save reads it from there.
                Me.grdMetadate.Rows(i).Cells("cmdSQL").Tag = dr("SQLSource")
                ' A positive Tag marks a row that is stored and unchanged, for example 7 for
                ' IdTipDetaliu 7.
                Me.grdMetadate.Rows(i).Tag = Convert.ToInt32(dr("IdTipDetaliu").ToString)
            Next
            isInLoad = False
        Catch ex As Exception
            ' Reset here too, or later edits would never mark rows as changed after a failed load.
            isInLoad = False
            MsgBox(ex.Message, vbExclamation, "Metadate")
        End Try
    End Sub

    Private Sub cmdExit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdExit.Click
        ' The control does not close itself; the host listening for CloseForm decides what to do.
        RaiseEvent CloseForm()
    End Sub

    Private Sub grdMetadate_CellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdMetadate.CellContentClick
        Dim c As DevComponents.DotNetBar.Controls.DataGridViewButtonXCell = TryCast(Me.grdMetadate.CurrentCell, DevComponents.DotNetBar.Controls.DataGridViewButtonXCell)
        ' Only the SQL button column, index 5, opens the editor; clicks elsewhere do nothing.
        If e.ColumnIndex = 5 Then
            If Not c Is Nothing Then
                Dim cc As DevComponents.DotNetBar.Controls.DataGridViewButtonXColumn = TryCast(Me.grdMetadate.Columns(e.ColumnIndex), DevComponents.DotNetBar.Controls.DataGridViewButtonXColumn)

                If Not cc Is Nothing Then
                    Dim SqlString As String = ""

                    If Not c.Tag Is Nothing Then SqlString = c.Tag.ToString()

                    Dim sql As New frmSQLString
                    sql.txtSQLString.Text = SqlString
                    sql.ShowDialog()
                    ' On confirm the text goes into the cell Tag and the row is marked changed:
                    ' Tag 7 becomes -7, while an already negative Tag stays as it is.
                    If Not sql.Cancel Then
                        c.Tag = sql.txtSQLString.Text

                        Me.grdMetadate.CurrentRow.Tag = IIf(Me.grdMetadate.CurrentRow.Tag > 0, -Me.grdMetadate.CurrentRow.Tag, Me.grdMetadate.CurrentRow.Tag)
                    End If

                    sql.Close()
                    sql.Dispose()
                    sql = Nothing
                End If

            End If
        End If
    End Sub

    Private Sub cmdSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSave.Click

        Dim denumire As String = ""
        Dim numIdCategorie As Long
        Dim numIdTipDetaliu As Long
        Dim numIdTipCamp As Long
        Dim numNoDigits As Decimal
        Dim SqlSource As String = ""
        Dim sxml As String

        sxml = "<xform>"
        ' Stops at Count - 2, so the grid's last row is never read.
        For i As Long = 0 To Me.grdMetadate.Rows.Count - 2
            numIdTipDetaliu = 0
            If Not Me.grdMetadate.Rows(i).Tag Is Nothing Then
                numIdTipDetaliu = Me.grdMetadate.Rows(i).Tag
            End If
            ' Only changed rows (negative Tag) and rows without a stored id (Tag unset or 0) are
            ' sent; unchanged positive rows are left out.
            If numIdTipDetaliu <= 0 Then


                ' Turns the dirty marker back into the real id, for example -7 to 7; new rows send
                ' 0.
                numIdTipDetaliu = -numIdTipDetaliu

                numIdCategorie = 0
                If Not IsDBNull(Me.grdMetadate.Rows(i).Cells("cmbCateg").Value) Then
                    numIdCategorie = Me.grdMetadate.Rows(i).Cells("cmbCateg").Value
                End If
                If numIdCategorie = 0 Then
                    ' Validation stops at the first bad row and nothing is sent; the message shows
                    ' a 1-based row, so i = 2 reports row 3.
                    MsgBox("Selectati categoria metadatei (randul " & i + 1 & ")!", vbExclamation, "Salvare metadate")
                    Exit Sub
                End If

                numIdTipCamp = 0
                If Not Me.grdMetadate.Rows(i).Cells("cmbTip") Is Nothing Then
                    numIdTipCamp = Me.grdMetadate.Rows(i).Cells("cmbTip").Value
                End If
                If numIdTipCamp = 0 Then
                    MsgBox("Selectati tipul asociat metadatei (randul " & i + 1 & ")!", vbExclamation, "Salvare metadate")
                    Exit Sub
                End If

                denumire = ""
                If Not IsDBNull(Me.grdMetadate.Rows(i).Cells("txtDenumire").Value) Then
                    denumire = Me.grdMetadate.Rows(i).Cells("txtDenumire").Value
                End If
                If denumire = "" Then
                    MsgBox("Selectati denumirea metadatei (randul " & i + 1 & ")!", vbExclamation, "Salvare metadate")
                    Exit Sub
                End If

                numNoDigits = 0
                If Not IsDBNull(Me.grdMetadate.Rows(i).Cells("numNoDigits").Value) Then
                    numNoDigits = Me.grdMetadate.Rows(i).Cells("numNoDigits").Value
                End If

                SqlSource = ""
                ' The SQL text is sent only when the cell Tag holds a value, otherwise an empty
                ' SQLSource goes out.
                If Not IsDBNull(Me.grdMetadate.Rows(i).Cells("cmdSQL").Tag) And Not Me.grdMetadate.Rows(i).Cells("cmdSQL").Tag Is Nothing Then

                    SqlSource = Me.grdMetadate.Rows(i).Cells("cmdSQL").Tag
                End If

                sxml &= "<Fisier>"
                sxml &= "<IdTipDetaliu>" & numIdTipDetaliu.ToString & "</IdTipDetaliu>"
                sxml &= "<IdCategorie>" & numIdCategorie.ToString & "</IdCategorie>"
                sxml &= "<IdTipCamp>" & numIdTipCamp.ToString & "</IdTipCamp>"
                sxml &= "<DenumireCamp>" & XML_EscapeCharacters(denumire) & "</DenumireCamp>"
                sxml &= "<NoDecimalDigits>" & numNoDigits.ToString & "</NoDecimalDigits>"
                sxml &= "<SQLSource>" & XML_EscapeCharacters(SqlSource) & "</SQLSource>"

                sxml &= "</Fisier>"
            End If
        Next

        ' Deletions are added after all edited rows, inside the same xform root.
        For Each id As Long In colDelRows
            sxml &= "<Sterge><IdTipDetaliu>" & id.ToString & "</IdTipDetaliu></Sterge>"
        Next
        sxml &= "</xform>"
        ' Only on success is the grid rebuilt from the server, which also clears colDelRows and
        ' restores positive Tags; on failure the grid keeps its edits.
        If WebService.DMS_UpdateNomMetadate(sxml) Then
            Me.grdMetadate.Columns.Clear()
            InitMetadate(WebService)

            MsgBox("Salvare completa!", vbInformation, "Salvare metadate")
        End If

    End Sub
    Public Function XML_EscapeCharacters(ByVal strValue As String) As String
        ' The ampersand is replaced first so the ampersands of entities added by later
        ' replacements are not escaped again, for example "a<b&c" becomes "a&lt;b&amp;c".
        strValue = strValue.Replace("&", "&amp;")
        strValue = strValue.Replace("'", "&apos;")
        strValue = strValue.Replace("<", "&lt;")
        strValue = strValue.Replace(">", "&gt;")

        Return strValue
    End Function


    Private Sub grdMetadate_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdMetadate.CellValueChanged
        If isInLoad Then Exit Sub

        ' Any user edit negates a positive Tag to mark the row changed; a Tag that is already
        ' negative keeps its value, so repeated edits do not flip it back.
        Me.grdMetadate.Rows(e.RowIndex).Tag = IIf(Me.grdMetadate.Rows(e.RowIndex).Tag > 0, -Me.grdMetadate.Rows(e.RowIndex).Tag, Me.grdMetadate.Rows(e.RowIndex).Tag)
    End Sub

    Private Sub grdMetadate_UserDeletedRow(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowEventArgs) Handles grdMetadate.UserDeletedRow
        ' Only rows with a nonzero Tag are recorded, and the sign is removed so an edited row with
        ' -7 is queued as 7.
        If e.Row.Tag <> 0 Then
            colDelRows.Add(IIf(e.Row.Tag < 0, -e.Row.Tag, e.Row.Tag))
        End If


    End Sub

    Private Sub cmdRefreshFileVerEX_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdRefreshFileVerEX.Click
        ' The columns are cleared first because InitMetadate adds a full set each time; this
        ' discards unsaved edits and pending deletions.
        Me.grdMetadate.Columns.Clear()
        InitMetadate(WebService)
    End Sub

End Class
