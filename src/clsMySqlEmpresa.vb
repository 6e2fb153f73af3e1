''' <summary>
''' Loads one row of the empreses table into public fields by company code. Carregar clears every
''' field before it queries, so a code with no row leaves an empty, inactive company with every
''' option off, and an empty EmpCodi is how a caller tells that no row was found.
''' </summary>
Public Class clsMySqlEmpresa

    Public EmpCodi As String = ""
    Public EmpNom As String = ""
    Public EmpActiu As Boolean = False
    Public EmpActualitzable As Boolean = False
    Public EmpCostos As Boolean = False
    Public EmpCartera As Boolean = False
    Public EmpAmortitzacions As Boolean = False
    Public EmpSII As Boolean = False

    Public Sub Carregar(xConn As MySqlConnection, xEmpCodi As String)
        '-------------------------------------------------------------------------
        'Carrega les dades de l'empresa. Si no existeix, EmpCodi queda buit.
        '-------------------------------------------------------------------------
        EmpCodi = ""
        EmpNom = ""
        EmpActiu = False
        EmpActualitzable = False
        EmpCostos = False
        EmpCartera = False
        EmpAmortitzacions = False
        EmpSII = False

        ' select * is read by column name, so column order does not matter, but each named column
        ' must exist.
        Dim mCmd As New MySqlCommand("select * from empreses where EmpCodi=@EmpCodi", xConn)
        mCmd.Parameters.AddWithValue("@EmpCodi", xEmpCodi)
        Using mReader As MySqlDataReader = mCmd.ExecuteReader()
            ' Only the first matching row is read.
            If mReader.Read() Then
                ' Each value is converted implicitly from the reader, so a NULL in any of these
                ' columns throws and the exception reaches the caller.
                EmpCodi = mReader("EmpCodi")
                EmpNom = mReader("EmpNom")
                EmpActiu = mReader("EmpActiu")
                EmpActualitzable = mReader("EmpActualitzable")
                EmpCostos = mReader("EmpCostos")
                EmpCartera = mReader("EmpCartera")
                EmpAmortitzacions = mReader("EmpAmortitzacions")
                EmpSII = mReader("EmpSII")
            End If
        End Using

    End Sub

End Class
