' Shows fault codes for one vehicle identifier (VIN) in a form by running an external Java program
' and then reading what it wrote into the SQL Server table stk_FSA. The click handler makes a
' fresh GUID and passes it to FSACheck, which runs the JAR and waits for it to exit. FSAResults
' then reads the TotalCoduri value stored against that GUID as IdTranzactie. A positive total
' leads to FILL_LISTVIEW_FROM_DB, which opens its own connection and hands the reader to
' FillListView. The second constructor must have set the path and connection fields first, because
' every step reads them.
Imports System.Data.SqlClient

Public Class FSA
    Dim CaleFisierJAVA As String = ""
    Dim CaleFisierJAR As String = ""
    Dim URL As String = ""
    Public VIN As String = ""
    Public Server As String
    Public mvarUser As String
    Public mvarPass As String
    Public strConnect As String

    Private Sub btnFSA_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFSA.Click
        ' An empty VIN stops here, before any process or query; VIN is filled only by the second
        ' constructor or by a direct assignment to the public field.
        If VIN = "" Then
            MsgBox("Completati VIN-ul!", MsgBoxStyle.Information)
            Exit Sub
        End If

        Dim strSQL As String
        ' The "N" format gives 32 hex digits with no hyphens, so the value passes as one unquoted
        ' argument and marks this run's rows in stk_FSA.
        Dim GUID As String = System.Guid.NewGuid.ToString("N")
        Dim TotalCoduri As Integer = -1

        lstResults.Items.Clear()

        ' When FSACheck returns False it has already shown its message, so nothing else happens
        ' and the list stays cleared.
        If FSACheck(GUID) Then
            TotalCoduri = FSAResults(GUID)

            ' -1 covers no matching row, a null total and a read error alike, so all three show
            ' the same error message.
            If TotalCoduri = 0 Then
                MsgBox("Nu exista niciun cod FSA pentru VIN-ul " & VIN & "!", MsgBoxStyle.Information)
            ElseIf TotalCoduri = -1 Then
                MsgBox("Eroare preluare rezultate!", MsgBoxStyle.Exclamation)
                Exit Sub
            Else
                ' The list query filters by VIN rather than by the GUID. Single quotes are
                ' doubled, so a VIN such as O'1 appears as O''1 inside the literal.
                strSQL = " SELECT distinct Cod, Descriere FROM stk_FSA (nolock) Where VIN = '" & Replace(VIN, "'", "''") & "'"
                ' Passing "Cod" makes each row's code value the Tag of its list item.
                FILL_LISTVIEW_FROM_DB(lstResults, strSQL, "Cod")
            End If
        End If
    End Sub

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    'Constructor2
    Public Sub New(ByVal pCaleFisierJava As String, ByVal pCaleFisierJar As String, ByVal pURL As String, ByVal pVIN As String, _
                   ByVal pServer As String, ByVal Utilizator As String, ByVal Parola As String)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        CaleFisierJAVA = pCaleFisierJava
        CaleFisierJAR = pCaleFisierJar
        URL = pURL
        VIN = pVIN
        Server = pServer
        mvarUser = Utilizator
        mvarPass = Parola
        ' FSAResults and FILL_LISTVIEW_FROM_DB use this string; FSACheck builds a JDBC form from
        ' the same server, user and password.
        strConnect = "UID=" & mvarUser & ";PWD=" & mvarPass & ";SERVER=" & Server & ";APP=;WSID=;DATABASE=STK"

        lblFSA.Text = "Verificam codurile FSA pentru VIN-ul " & VIN & " ? "

    End Sub

    Public Function FSACheck(ByVal pGUID As String) As Boolean
        FSACheck = False

        Try
            ' The Java program gets the database location, user and password as one JDBC URL,
            ' passed as the last command-line argument.
            Dim DatabaseURL As String = "jdbc:sqlserver://" & Server & ";DatabaseName=STK" & _
                                        ";user=" & mvarUser & ";password=" & mvarPass & _
                                        ";databaseName=STK;"
            Dim myProcess As New Process
            myProcess.EnableRaisingEvents = False
            myProcess.StartInfo.UseShellExecute = False
            myProcess.StartInfo.CreateNoWindow = True
            myProcess.StartInfo.FileName = CaleFisierJAVA
            ' The arguments are the quoted JAR path, the URL, the quoted VIN, the GUID and the
            ' JDBC URL. Double quotes are removed from the VIN so it stays one argument, e.g. AB"C
            ' becomes "ABC".
            myProcess.StartInfo.Arguments = "-jar """ & CaleFisierJAR & """ " & URL & " """ & Replace(VIN, """", "") & """ " & pGUID & " " & DatabaseURL

            myProcess.Start()
            ' This blocks the UI until Java exits, so its rows exist before FSAResults reads them.
            ' The exit code is not read, so True means only that the process started and ended.
            myProcess.WaitForExit()
            myProcess.Dispose()
            FSACheck = True
        Catch ex As Exception
            ' An exception, for example a java.exe path that cannot be started, makes FSACheck
            ' return False after showing its message.
            FSACheck = False
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)

        End Try
    End Function

    Public Function FSAResults(ByVal pID As String) As Integer
        Dim objConnect As New SqlConnection(strConnect)
        Dim strSQL As String = "Select * from stk_FSA (nolock) where IdTranzactie = @IdTranzactie"
        Dim CmdSql As SqlCommand
        Dim DtrReaderSql As SqlDataReader

        ' The result stays -1 unless at least one row is read.
        FSAResults = -1

        Try
            objConnect.Open()
            CmdSql = New SqlCommand(strSQL, objConnect)
            ' Nothing is replaced by an empty string, so the parameter always carries a string
            ' value.
            CmdSql.Parameters.AddWithValue("@IdTranzactie", If(pID, ""))

            DtrReaderSql = CmdSql.ExecuteReader()

            Do While DtrReaderSql.Read
                ' Each row overwrites the result, so when several rows share the IdTranzactie the
                ' last one read wins; a null total gives -1.
                FSAResults = IIf(IsDBNull(DtrReaderSql("TotalCoduri")), -1, DtrReaderSql("TotalCoduri"))
            Loop

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)

        Finally
            ' The connection is closed on both success and failure.
            objConnect.Close()
        End Try


    End Function

    Private Sub cmdInchide_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdInchide.Click
        Me.Close()
    End Sub

    Public Sub FILL_LISTVIEW_FROM_DB(ByRef lstView As System.Windows.Forms.ListView, ByVal strString As String, ByVal TagCol As String, Optional ByVal Sub1_Tag As String = "")
        ' An error is shown, the remaining statements are skipped and the connection is closed.
        On Error GoTo Eroare
        ' The connection is created before Open so the handler at Eroare can still close it.
        Dim i_Connect As New SqlConnection
        i_Connect.ConnectionString = strConnect
        i_Connect.Open()

        Dim i_DataReader As SqlDataReader
        Dim i_Command As New SqlCommand(strString)
        i_Command.Connection = i_Connect
        i_DataReader = i_Command.ExecuteReader()
        FillListView(lstView, i_DataReader, TagCol, Sub1_Tag)

        i_Connect.Close()
        Exit Sub
Eroare:
        ' Any error in opening, running the query or filling the list jumps here.
        MsgBox(Err.Description, MsgBoxStyle.Exclamation)
        i_Connect.Close()
    End Sub

    Public Sub FillListView(ByRef MyListView As ListView, ByRef myData As SqlDataReader, _
                        ByVal TagCol As String, Optional ByVal Sub1_Tag As String = "")

        ' *** Initialisation *** '
        MyListView.Visible = False
        ' Clear removes columns as well as items, so each call rebuilds the columns from the
        ' reader's fields.
        MyListView.Clear()

        ' ***  Column creation *** '
        Dim i As Short = 0, j As Short, tempColumn As ColumnHeader
        For i = 0 To myData.FieldCount - 1
            tempColumn = New ColumnHeader
            tempColumn.Text = myData.GetName(i)
            ' 120 is only a starting width; the loop after the rows resizes each column to its
            ' content.
            tempColumn.Width = 120
            MyListView.Columns.Add(tempColumn)
        Next i

        ' *** Filling the listview *** '
        Dim tempItem As ListViewItem, tempString As Object
        Try
            While myData.Read
                tempItem = New ListViewItem
                ' The first field becomes the item text; the other fields become subitems, with
                ' nulls shown as empty strings.
                tempItem.Text = myData(0)
                For j = 1 To myData.FieldCount - 1
                    If myData.IsDBNull(j) = True Then
                        tempItem.SubItems.Add("")
                    Else
                        tempString = myData(j)
                        tempItem.SubItems.Add(tempString.ToString)
                    End If
                Next j
                ' TagCol must name a column in the result; otherwise the read throws and Catch
                ' shows the message, leaving the rows added so far.
                If TagCol <> "" Then tempItem.Tag = myData.Item(TagCol)
                ' A null Sub1_Tag value is stored as 0.
                If Sub1_Tag <> "" Then tempItem.SubItems(0).Tag = IIf(IsDBNull(myData.Item(Sub1_Tag)), 0, myData.Item(Sub1_Tag))
                MyListView.Items.Add(tempItem)
            End While

            ' *** resizing the columns *** '
            For j = 0 To MyListView.Columns.Count - 1
                MyListView.Columns(j).AutoResize(ColumnHeaderAutoResizeStyle.ColumnContent)
            Next j

        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString, "Data Error")

        Finally
            ' The list was hidden while it was filled; Finally shows and redraws it again even
            ' after an error.
            MyListView.Visible = True
            MyListView.Refresh()

        End Try
    End Sub
End Class
