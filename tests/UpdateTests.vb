Imports System.IO

Public Class UpdateTests

    ''' <summary>
    ''' One active, updatable company with one option on, and a licence that may update, with keys K
    ''' and N.
    ''' </summary>
    Private Const Rows As String = "insert into empreses values ('ACME','Acme SL',1,1,1,0,0,0); insert into llicencies (LlicEmpresa, LlicUsuari, LlicPotActualitzar, LlicVal, LlicNet) values ('ACME','PERE',1,'K','N');"

    ' Connects, then sets the form up for one row as btnActualitzar_Click does past the licence check.
    Private Shared Function Behind(programName As String, zip As String, ByRef f As frmGWnetUpdMain) As Long
        Reset(Rows)
        Serve()
        Dim fz As New ICSharpCode.SharpZipLib.Zip.FastZip()
        Directory.CreateDirectory(Path.Combine(Www, "new"))
        File.Copy(Program("2.0.0.0"), Path.Combine(Www, "new", "GemCar.exe"), True)
        Directory.CreateDirectory(Path.Combine(Www, "new", "Informes"))
        fz.CreateEmptyDirectories = True
        fz.CreateZip(Path.Combine(Www, "GW_Update", "GemCar_2.zip"), Path.Combine(Www, "new"), True, "")
        f = Start()
        f.btnConectar.PerformClick()
        ' Private fields are set by reflection to the state btnActualitzar_Click leaves, so
        ' zDescarregar can be called directly.
        SetField(f, "mPrograma", programName)
        SetField(f, "mVerZip", zip)
        SetField(f, "mVersióDisponible", "2.0.0.0")
        Dim act = Field(f, "mClsActualització")
        ' The record is cleared and inserted with result PI, so a test that stops early still
        ' finds PI in its row.
        act.Buidar()
        act.ActPrograma = programName
        act.ActResultat = "PI"
        Dim id = act.CrearNouRegistre(Field(f, "mMySqlConn"))
        ' The id is stored on the form so its later writes update this row, and it is returned for
        ' the test's own queries.
        SetField(f, "mActId", id)
        Return id
    End Function

    <Fact>
    Sub Update_replaces_the_program_backs_it_up_and_records_OK()
        OnSta(Sub()
                  Dim f As frmGWnetUpdMain = Nothing
                  Dim id = Behind("GemCar", "GemCar_2.zip", f)
                  ' The identity settings are blanked so the final assertion can check that the
                  ' run writes the company and user back.
                  SaveSetting("GemWin", "Settings", "LlicEmpresa", "")
                  SaveSetting("GemWin", "Settings", "LlicUsuari", "")
                  ' Three report files are created. With only mEmpCostos set, only centres.rpt is
                  ' expected to remain afterwards.
                  For Each rpt In {"centres.rpt", "ccCartera.rpt", "ImmobilitzatGeneral.rpt"}
                      File.WriteAllText(Path.Combine(Here, rpt), "")
                  Next
                  mEmpCostos = True
                  mEmpCartera = False
                  mEmpAmortitzacions = False
                  ' zDescarregar is given the installed version; it returns True here and False in
                  ' the stopping cases below.
                  Assert.True(Run(f, "zDescarregar", "1.5.0.0"))
                  ' With OK, the row gets OK and the new version, and the licence's LlicUltVersio
                  ' is set too.
                  Run(f, "zGestionarResultats", "OK")
                  Assert.Equal(File.ReadAllBytes(Program("2.0.0.0")), File.ReadAllBytes(Path.Combine(Here, "GemCar.exe")))
                  ' The old exe is kept under Download\BackUp, and the Download\Update folder is
                  ' gone afterwards.
                  Assert.Equal(File.ReadAllBytes(Program("1.5.0.0")), File.ReadAllBytes(Path.Combine(Here, "Download", "BackUp", "GemCar.exe")))
                  Assert.False(Directory.Exists(Path.Combine(Here, "Download", "Update")))
                  Assert.Equal({True, False, False}, {"centres.rpt", "ccCartera.rpt", "ImmobilitzatGeneral.rpt"}.Select(Function(r) File.Exists(Path.Combine(Here, r))))
                  ' The join has no condition on llicencies, which works here because Rows inserts
                  ' exactly one licence.
                  Assert.Equal("OK	2.0.0.0	2.0.0.0", Sql("select ActResultat, ActVersioDesc, LlicUltVersio from actualitzacions, llicencies where ActId=" & id))
                  Assert.Equal({"ACME", "PERE"}, {GetSetting("GemWin", "Settings", "LlicEmpresa"), GetSetting("GemWin", "Settings", "LlicUsuari")})
              End Sub)
    End Sub

    ''' <summary>
    ''' Each row stops at a different point. Answering No records DwnCancUsr, the SII program
    ''' records gwUbic0, and a zip the server lacks leaves the PI written by Behind.
    ''' </summary>
    <Theory>
    <InlineData("GemCar", "GemCar_2.zip", DialogResult.No, "DwnCancUsr")>
    <InlineData("SII", "Sii_5.zip", DialogResult.Yes, "gwUbic0")>
    <InlineData("GemCar", "Missing.zip", DialogResult.Yes, "PI")>
    Sub Update_stops_without_replacing(programName As String, zip As String, answer As DialogResult, expected As String)
        OnSta(Sub()
                  Dim f As frmGWnetUpdMain = Nothing
                  Dim id = Behind(programName, zip, f)
                  ' Answer is set after Behind, so the dialogs of the connect step are still
                  ' answered Yes.
                  Ui.Answer = answer
                  Assert.False(Run(f, "zDescarregar", "1.5.0.0"))
                  Assert.Equal(File.ReadAllBytes(Program("1.5.0.0")), File.ReadAllBytes(Path.Combine(Here, "GemCar.exe")))
                  Assert.Equal(expected, Sql("select ActResultat from actualitzacions where ActId=" & id))
              End Sub)
    End Sub

    <Fact>
    Sub Actualitzar_after_a_Connect_whose_licence_may_not_update_is_refused()
        OnSta(Sub()
                  ' No licence row is inserted, so the connect logs EmpUsr0 and the update attempt
                  ' is refused.
                  Reset("insert into empreses values ('ACME','Acme SL',1,1,0,0,0,0);")
                  Dim f = Start()
                  f.btnConectar.PerformClick()
                  Assert.True(f.btnActualitzar.Visible)
                  f.btnActualitzar.PerformClick()
                  ' group_concat ordered by ActId lists the results in insertion order: one from
                  ' the connect and two from the refused update.
                  Assert.Equal("EmpUsr0 NoAutoritz NoAutoritz", Sql("select group_concat(ActResultat order by ActId separator ' ') from actualitzacions"))
                  ' The refusal message appears twice, and AnswerDialogs records each one.
                  Assert.Equal(2, Msgs.Where(Function(m) m = "Usuari no autoritzat.").Count())
              End Sub)
    End Sub

End Class
