''' <summary>
''' Checks what the main window shows and records after its connect button is pressed, against
''' freshly reset tables and settings. Each test runs inside OnSta, resets the tables with Reset,
''' opens the window with Start and clicks btnConectar, then reads labels, the programs grid or the
''' actualitzacions table. Company and Licence are SQL templates filled through String.Format, so
''' the theories can vary the company flags and the licence keys row by row.
''' </summary>
Public Class ConnectTests

    ''' <summary>
    ''' The six placeholders fill the columns after the code and the name, in the table's own column
    ''' order. The theory passes active, then updatable, then one options value for the last four.
    ''' </summary>
    Private Const Company As String = "insert into empreses values ('ACME','Acme SL',{0},{1},{2},{3},{4},{5});"
    Private Const Licence As String = "insert into llicencies (LlicEmpresa, LlicUsuari, LlicPotActualitzar, LlicVal, LlicNet) values ('ACME','PERE',{0},'{1}','{2}');"

    ''' <summary>
    ''' Writes each grid row as program=local&gt;offered and joins the rows with spaces, so one
    ''' string assertion checks every row and their order.
    ''' </summary>
    Private Shared Function Rows(f As frmGWnetUpdMain) As String
        Return String.Join(" ", f.ProgramsGridView.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells("verprograma").Value & "=" & r.Cells("VersióLocal").Value & ">" & r.Cells("verversio").Value))
    End Function

    <Fact>
    Sub Connect_lists_the_installed_programs_and_logs_an_unknown_identity()
        OnSta(Sub()
                  Reset()
                  Dim f = Start("NOPE", lang:="ES")
                  f.btnConectar.PerformClick()
                  Assert.Equal("*** NO EXISTE ***", f.lblEmpNom.Text)
                  Assert.Equal("GemCar=1.5.0.0>2.0.0.0 GemWin=1.5.0.0>02.00.00", Rows(f))
                  ' Only the row with a timestamp is read, and Sql returns its columns separated
                  ' by tabs.
                  Assert.Equal("NOPE	PERE	EmpUsr0	IDENT.INCORRECTA - versions: GW:1.5.0.0 GC:1.5.0.0", Sql("select ActEmpCodi, ActLlicUsuari, ActResultat, ActObservacions from actualitzacions where ActDataHora is not null"))
              End Sub)
    End Sub

    <Theory>
    <InlineData(0, 1, 0, "Inactiva")>
    <InlineData(1, 0, 0, "No actualitzable")>
    <InlineData(1, 1, 1, "Actualit. + CentresCost + Cartera + Amortitzacions + SII")>
    Sub Connect_shows_the_state_of_the_company(active As Integer, updatable As Integer, options As Integer, expected As String)
        OnSta(Sub()
                  ' For the row (1, 1, 1), every option column becomes 1, so the label lists all
                  ' four options after the updatable mark.
                  Reset(String.Format(Company, active, updatable, options, options, options, options))
                  Dim f = Start()
                  f.btnConectar.PerformClick()
                  Assert.Equal({"Acme SL", expected}, {f.lblEmpNom.Text, f.lblEmpActiu_Actualitzable.Text})
              End Sub)
    End Sub

    <Theory>
    <InlineData(0, "K", "N", "", "NETKEY", "No actualitzable|-")>
    <InlineData(1, "", "", "", "NETKEY", "Actualitzable|Codi de llicència no trobat a la BD")>
    <InlineData(1, "K", "N", "", "", "Actualitzable|Codi de llicència no trobat")>
    <InlineData(1, "K", "", "OTHER", "", "Actualitzable|Codi de llicència erroni")>
    <InlineData(1, "K", "N", "", "NETKEY", "Actualitzable|Codi de llicència .net erroni")>
    Sub Connect_checks_the_licence(may As Integer, dbKey As String, dbNetKey As String, machineKey As String, netKey As String, expected As String)
        OnSta(Sub()
                  Reset(String.Format(Company, 1, 1, 0, 0, 0, 0) & String.Format(Licence, may, dbKey, dbNetKey))
                  ' Only one row installs a machine key in the registry; the others run with none.
                  If machineKey <> "" Then Install(machineKey)
                  Dim f = Start(netKey:=netKey)
                  f.btnConectar.PerformClick()
                  Assert.Equal(expected, f.lblLlicUsuari.Text & "|" & f.lblLlicVal.Text)
                  ' An empty grid shows that none of these licence outcomes lists programs.
                  Assert.Equal("", Rows(f))
              End Sub)
    End Sub

    <Fact>
    Sub CtrlF1_lists_every_version_and_Tots_selects_all_or_the_first()
        OnSta(Sub()
                  Reset()
                  Dim f = Start("NOPE")
                  f.btnConectar.PerformClick()
                  Assert.Equal(2, f.ProgramsGridView.SelectedRows.Count)
                  f.chkSeleccio.Checked = False
                  ' With the checkbox cleared, only the first row, index 0, stays selected.
                  Assert.Equal({0}, f.ProgramsGridView.SelectedRows.Cast(Of DataGridViewRow).Select(Function(r) r.Index))
                  f.chkSeleccio.Checked = True
                  Assert.Equal(2, f.ProgramsGridView.SelectedRows.Count)
                  ' The KeyDown handler is invoked by reflection with Ctrl+F1. After that, the
                  ' grid also lists 03.00.00, which Reset inserts as not available.
                  Run(f, "frmGWnetUpdMain_KeyDown", f, New KeyEventArgs(Keys.Control Or Keys.F1))
                  Assert.Equal("GemCar=1.5.0.0>2.0.0.0 GemWin=1.5.0.0>03.00.00 GemWin=1.5.0.0>02.00.00", Rows(f))
                  Assert.False(f.chkSeleccio.Checked Or f.chkSeleccio.Enabled)
                  ' The connection is read before Close so the test can check that closing the
                  ' form also closes it.
                  Dim conn As MySql.Data.MySqlClient.MySqlConnection = Field(f, "mMySqlConn")
                  f.Close()
                  Assert.Equal(ConnectionState.Closed, conn.State)
              End Sub)
    End Sub

End Class
