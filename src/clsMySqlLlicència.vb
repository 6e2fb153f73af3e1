''' <summary>
''' Reads and updates the licence row that matches a company code and a user in the llicencies
''' table. Carregar resets the fields before it queries, so LlicId stays 0 when no row matches, and
''' it reads only the first row when several match. ActualitzarVersio writes back only
''' LlicUltVersio, taken from the field and not from an argument, so the caller sets that field
''' first. It matches rows by company and user, not by LlicId, so it updates every matching row and
''' does not need Carregar to have run.
''' </summary>
Public Class clsMySqlLlicència

    Public LlicId As Long = 0
    Public LlicPotActualitzar As Boolean = False
    Public LlicVal As String = ""
    Public LlicNet As String = ""
    Public LlicUltVersio As String = ""

    Public Sub Carregar(xConn As MySqlConnection, xEmpCodi As String, xUsuari As String)
        '-------------------------------------------------------------------------
        'Carrega la llicència de l'usuari de l'empresa. Si no existeix, LlicId és 0.
        '-------------------------------------------------------------------------
        LlicId = 0
        LlicPotActualitzar = False
        LlicVal = ""
        LlicNet = ""
        LlicUltVersio = ""

        Dim mCmd As New MySqlCommand("select * from llicencies where LlicEmpresa=@LlicEmpresa and LlicUsuari=@LlicUsuari", xConn)
        mCmd.Parameters.AddWithValue("@LlicEmpresa", xEmpCodi)
        mCmd.Parameters.AddWithValue("@LlicUsuari", xUsuari)
        Using mReader As MySqlDataReader = mCmd.ExecuteReader()
            If mReader.Read() Then
                ' A NULL in any of these columns fails the implicit conversion, and the exception
                ' reaches the caller.
                LlicId = mReader("LlicId")
                LlicPotActualitzar = mReader("LlicPotActualitzar")
                LlicVal = mReader("LlicVal")
                LlicNet = mReader("LlicNet")
                LlicUltVersio = mReader("LlicUltVersio")
            End If
        End Using

    End Sub

    Public Sub ActualitzarVersio(xEmpCodi As String, xUsuari As String, xConn As MySqlConnection)
        '-------------------------------------------------------------------------
        'Desa LlicUltVersio a la llicència de l'usuari de l'empresa
        '-------------------------------------------------------------------------
        Dim mCmd As New MySqlCommand("update llicencies set LlicUltVersio=@LlicUltVersio where LlicEmpresa=@LlicEmpresa and LlicUsuari=@LlicUsuari", xConn)
        mCmd.Parameters.AddWithValue("@LlicUltVersio", LlicUltVersio)
        mCmd.Parameters.AddWithValue("@LlicEmpresa", xEmpCodi)
        mCmd.Parameters.AddWithValue("@LlicUsuari", xUsuari)
        ' When no row matches, the update changes nothing and raises no error.
        mCmd.ExecuteNonQuery()

    End Sub

End Class
