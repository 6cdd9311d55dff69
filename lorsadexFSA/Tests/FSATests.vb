Imports lorsadex.FSA

' Each job as the COM host runs it: PartsOrdering.Initialize, the form shown through the proxy,
' its buttons pressed, and the message boxes it shows closed and recorded.
Public Class FSATests
    Implements IClassFixture(Of SqlServerFixture)

    ''' <summary>
    ''' The VIN for which the tests expect two codes, 21S12 and 22B07, in the database the fixture
    ''' starts.
    ''' </summary>
    Private Const VinDouaCoduri As String = "TSTFSA00000000001"
    Private ReadOnly db As SqlServerFixture
    ''' <summary>
    ''' Message box texts recorded by the closer timer during one test, in the order the boxes
    ''' appeared.
    ''' </summary>
    Private ReadOnly mesaje As New List(Of String)
    ''' <summary>
    ''' Set only when the driver timer closes the form itself, so a test can tell whether the form
    ''' closed by its own action.
    ''' </summary>
    Private inchisDeTest As Boolean

    Public Sub New(ByVal fixture As SqlServerFixture)
        db = fixture
    End Sub

    ' Shows the form for the VIN, runs each step on it from a timer, and closes it after the last.
    Private Function Arata(ByVal vin As String, ByVal parola As String, ByVal ParamArray pasi() As Action(Of FSA)) As DialogResult
        ' The form is reached through the same Interop.PartsOrdering class the COM host creates.
        Dim proxy As New Interop.PartsOrdering()
        proxy.Initialize(vin, db.Server, SqlServerFixture.User, parola)
        Dim pas As Integer = 0
        ' Every 50 ms, each open message box has the private field msgbox_text read by reflection
        ' (the message, not the caption) and is then closed.
        Dim closer As New Timer With {.Interval = 50}
        AddHandler closer.Tick, Sub()
                                    For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                        If f.GetType().Name = "MessageBoxForm" Then
                                            mesaje.Add(CStr(f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f)))
                                            f.Close()
                                        End If
                                    Next
                                End Sub
        ' Each tick runs at most one step, so the message loop handles a step's effects before the
        ' next. With two steps, tick 1 runs step 1, tick 2 runs step 2 and tick 3 closes the form.
        ' Ticks before the form opens do nothing.
        Dim driver As New Timer With {.Interval = 100}
        AddHandler driver.Tick, Sub()
                                    Dim form As FSA = Application.OpenForms.OfType(Of FSA)().FirstOrDefault()
                                    If form Is Nothing Then Return
                                    If pas < pasi.Length Then
                                        pas += 1
                                        pasi(pas - 1)(form)
                                    Else
                                        driver.Stop()
                                        inchisDeTest = True
                                        form.Close()
                                    End If
                                End Sub
        closer.Start()
        driver.Start()
        ' ShowDialog runs its own message loop, and both timers tick inside it until the form
        ' closes.
        Dim result As DialogResult = proxy.ShowDialog()
        ' Disposing the timers after the dialog stops them from acting on forms opened by later
        ' tests.
        closer.Dispose()
        driver.Dispose()
        Return result
    End Function

    Private Shared Sub Verifica(ByVal form As FSA)
        CType(form.Controls("btnFSA"), Button).PerformClick()
    End Sub

    Private Shared Function Lista(ByVal form As FSA) As ListView
        Return CType(form.Controls("lstResults"), ListView)
    End Function

    <Fact>
    Public Sub FormOpensWithItsResources()
        Dim text As String = "", butoane As String = "", marime As Drawing.Size
        Arata(VinDouaCoduri, SqlServerFixture.Parola, Sub(f)
                                                          text = f.Text
                                                          butoane = f.Controls("btnFSA").Text & "|" & f.Controls("cmdInchide").Text
                                                          marime = f.Controls("lstResults").Size
                                                      End Sub)
        Assert.Equal("Verificare coduri FSA", text)
        Assert.Equal("Verifica|Inchide", butoane)
        Assert.True(marime.Width > 0 AndAlso marime.Height > 0)
    End Sub

    <Fact>
    Public Sub VinWithTwoCodesListsBothOnce()
        Dim eticheta As String = "", randuri As New List(Of String)
        Dim citeste As Action(Of FSA) = Sub(f)
                                            Dim lv As ListView = Lista(f)
                                            randuri.Add(String.Join(",", lv.Columns.Cast(Of ColumnHeader)().Select(Function(c) c.Text)) & ":" &
                                                String.Join(";", lv.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text & "=" & i.SubItems(1).Text).OrderBy(Function(s) s)))
                                        End Sub
        ' Checking twice and reading the list after each check shows that a second check does not
        ' add the codes again.
        Arata(VinDouaCoduri, SqlServerFixture.Parola, Sub(f) eticheta = f.Controls("lblFSA").Text, AddressOf Verifica, citeste, AddressOf Verifica, citeste)
        Assert.Contains(VinDouaCoduri, eticheta)
        Dim asteptat As String = "Cod,Descriere:21S12=Inlocuire pompa de combustibil;22B07=Actualizare program modul motor"
        ' Both reads must match. Items are sorted so their order in the list does not matter.
        Assert.Equal({asteptat, asteptat}, randuri)
        Assert.Empty(mesaje)
    End Sub

    <Fact>
    Public Sub VinWithoutCodes()
        Dim randuri As Integer = -1
        Arata("TSTFSA00000000002", SqlServerFixture.Parola, AddressOf Verifica, Sub(f) randuri = Lista(f).Items.Count)
        Assert.Equal({"Nu exista niciun cod FSA pentru VIN-ul TSTFSA00000000002!"}, mesaje)
        Assert.Equal(0, randuri)
    End Sub

    <Fact>
    Public Sub EmptyVin()
        Arata("", SqlServerFixture.Parola, AddressOf Verifica)
        Assert.Equal({"Completati VIN-ul!"}, mesaje)
    End Sub

    <Fact>
    Public Sub WrongDatabasePassword()
        ' A wrong password should produce two boxes: the server's login error, then the generic
        ' failure message.
        Arata(VinDouaCoduri, "gresita", AddressOf Verifica)
        Assert.Equal(2, mesaje.Count)
        Assert.Contains("Login failed for user 'sa'.", mesaje(0))
        Assert.Equal("Eroare preluare rezultate!", mesaje(1))
    End Sub

    <Fact>
    Public Sub CloseButtonClosesTheForm()
        ' The Close button ends the dialog as Cancel before the driver's closing tick, so
        ' inchisDeTest stays False.
        Dim result As DialogResult = Arata(VinDouaCoduri, SqlServerFixture.Parola, Sub(f) CType(f.Controls("cmdInchide"), Button).PerformClick())
        Assert.Equal(DialogResult.Cancel, result)
        Assert.False(inchisDeTest)
        Assert.Empty(Application.OpenForms.OfType(Of FSA)())
    End Sub
End Class
