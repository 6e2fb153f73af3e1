Public Class StartTests

    <Theory>
    <InlineData("CA", "Connectar", "Dades d'identificació de GemWin :")>
    <InlineData("", "Conectar", "Datos de identificación de GemWin :")>
    Sub Start_shows_the_settings_in_the_chosen_language(lang As String, connect As String, group As String)
        OnSta(Sub()
                  Dim f = Start(lang:=lang)
                  Assert.Equal({"ACME", "PERE", "NETKEY"}, {f.txtLicEmpCodi.Text, f.txtLicUsuari.Text, f.txtLlicenciaNet.Text})
                  Assert.Equal({connect, group}, {f.btnConectar.Text, f.GrBxIdentificació.Text})
                  Assert.Contains("ver. 01.00.00", f.Text)
              End Sub)
    End Sub

End Class
