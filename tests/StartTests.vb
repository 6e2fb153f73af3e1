''' <summary>
''' Checks that opening the window shows no message box, fills the identity boxes from the saved
''' settings and from the keys written by Install, and labels the controls in the chosen language.
''' An empty language setting gives the Spanish texts.
''' </summary>
Public Class StartTests

    <Theory>
    <InlineData("CA", "Connectar", "Dades d'identificació de GemWin :")>
    <InlineData("", "Conectar", "Datos de identificación de GemWin :")>
    Sub Start_shows_the_settings_and_installed_keys_in_the_chosen_language(lang As String, connect As String, group As String)
        OnSta(Sub()
                  Install("KEY-A", "KEY-B")
                  Dim f = Start(lang:=lang)
                  Assert.Empty(Msgs)
                  Assert.Equal({"ACME", "PERE", "KEY-A, KEY-B", "NETKEY"}, {f.txtLicEmpCodi.Text, f.txtLicUsuari.Text, f.txtLlicència.Text, f.txtLlicenciaNet.Text})
                  Assert.Equal({connect, group}, {f.btnConectar.Text, f.GrBxIdentificació.Text})
                  Assert.Contains("ver. 01.00.00", f.Text)
              End Sub)
    End Sub

End Class
