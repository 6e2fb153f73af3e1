''' <summary>
''' Holds one row of the actualitzacions table as public string fields and writes it to MySQL. A
''' caller fills the fields, calls CrearNouRegistre once to insert them and keeps the returned
''' ActId, then may change fields and call Desar with that id to overwrite the same row. Both paths
''' build their command through zComanda, which binds each of the twelve fields to the parameter of
''' the same name in mCamps, so the insert and the update both write all twelve columns from the
''' current field values. Buidar, also run by the constructor, resets every field to an empty
''' string, so a reused instance carries nothing over from the previous record.
''' </summary>
Public Class clsMySqlActualització

    Public ActActualitzador As String
    Public ActActualitzadorVersio As String
    Public ActDataHora As String
    Public ActEmpCodi As String
    Public ActLlicUsuari As String
    Public ActObservacions As String
    Public ActPrograma As String
    Public ActResultat As String
    Public ActVersioDesc As String
    Public ActVersioAnt As String
    Public ActWinPc As String
    Public ActWinUser As String

    Private Const mCamps As String = "ActActualitzador=@ActActualitzador, ActActualitzadorVersio=@ActActualitzadorVersio, ActDataHora=@ActDataHora, ActEmpCodi=@ActEmpCodi, ActLlicUsuari=@ActLlicUsuari, ActObservacions=@ActObservacions, ActPrograma=@ActPrograma, ActResultat=@ActResultat, ActVersioDesc=@ActVersioDesc, ActVersioAnt=@ActVersioAnt, ActWinPc=@ActWinPc, ActWinUser=@ActWinUser"

    Public Sub New()
        Buidar()
    End Sub

    Public Sub Buidar()
        ActActualitzador = ""
        ActActualitzadorVersio = ""
        ActDataHora = ""
        ActEmpCodi = ""
        ActLlicUsuari = ""
        ActObservacions = ""
        ActPrograma = ""
        ActResultat = ""
        ActVersioDesc = ""
        ActVersioAnt = ""
        ActWinPc = ""
        ActWinUser = ""
    End Sub

    Public Function CrearNouRegistre(xConn As MySqlConnection) As Long
        '-------------------------------------------------------------------------
        'Insereix el registre i en torna l'ActId, o 0 si no s'ha pogut inserir
        '-------------------------------------------------------------------------
        Try
            ' Only an empty timestamp is filled in, with the current time converted by
            ' aMySqlDateTime, so a value the caller set is kept.
            If ActDataHora = "" Then ActDataHora = aMySqlDateTime(Now)
            Dim mCmd As MySqlCommand = zComanda("insert into actualitzacions set " & mCamps, xConn)
            mCmd.ExecuteNonQuery()
            ' LastInsertedId is the generated key of the row this command just inserted, and it is
            ' the id that Desar needs later.
            Return mCmd.LastInsertedId

        Catch ex As Exception
            ' Any failure in building or running the insert gives 0, and the exception goes no
            ' further, so callers must read 0 as no row.
            Return 0

        End Try

    End Function

    ''' <summary>
    ''' Unlike CrearNouRegistre, this has no Try, so a database error reaches the caller.
    ''' </summary>
    Public Sub Desar(xActId As Long, xConn As MySqlConnection)
        '-------------------------------------------------------------------------
        'Desa les dades al registre xActId
        '-------------------------------------------------------------------------
        Dim mCmd As MySqlCommand = zComanda("update actualitzacions set " & mCamps & " where ActId=@ActId", xConn)
        ' @ActId is added after zComanda because only the where clause of the update uses it.
        mCmd.Parameters.AddWithValue("@ActId", xActId)
        mCmd.ExecuteNonQuery()

    End Sub

    ''' <summary>
    ''' Creates the command for xSql on xConn and binds the current value of every field. The SQL
    ''' may use only these parameter names plus any the caller adds, as Desar does.
    ''' </summary>
    Private Function zComanda(xSql As String, xConn As MySqlConnection) As MySqlCommand

        Dim mCmd As New MySqlCommand(xSql, xConn)
        With mCmd.Parameters
            .AddWithValue("@ActActualitzador", ActActualitzador)
            .AddWithValue("@ActActualitzadorVersio", ActActualitzadorVersio)
            .AddWithValue("@ActDataHora", ActDataHora)
            .AddWithValue("@ActEmpCodi", ActEmpCodi)
            .AddWithValue("@ActLlicUsuari", ActLlicUsuari)
            .AddWithValue("@ActObservacions", ActObservacions)
            .AddWithValue("@ActPrograma", ActPrograma)
            .AddWithValue("@ActResultat", ActResultat)
            .AddWithValue("@ActVersioDesc", ActVersioDesc)
            .AddWithValue("@ActVersioAnt", ActVersioAnt)
            .AddWithValue("@ActWinPc", ActWinPc)
            .AddWithValue("@ActWinUser", ActWinUser)
        End With
        Return mCmd

    End Function

End Class
