Imports MySql.Data.MySqlClient
Imports System.IO
Imports System.Security.Principal

''' <summary>
''' Form that checks a company code and user against a MySQL database, lists the builds of the
''' programs found in its own startup folder, and for each chosen row downloads a zip, unpacks it,
''' backs up the startup folder and copies the new files over it. Load reads the registry and sets
''' the language texts, and the first Activated captures the Windows identity. Connect (zCarregar)
''' opens mMySqlConn and fills mClsEmpresa, mClsLlicència and the grid, and the Update button relies
''' on all of that. Each attempt is written as an update record through mClsActualització and closed
''' by zGestionarResultats.
''' </summary>
Public Class frmGWnetUpdMain

    ''' <summary>
    ''' Raised in Load and cleared on the first Activated, so the one-time setup there runs once
    ''' even though Activated fires each time the form regains focus.
    ''' </summary>
    Dim mPrimeraActivació As Boolean
    ''' <summary>
    ''' Either "CA" or "ES", derived in Load; every message and status text below picks its language
    ''' by testing this value.
    ''' </summary>
    Dim mIdioma As String
    Dim mClsEmpresa As New clsMySqlEmpresa
    Private mClsLlicència As New clsMySqlLlicència
    Private mClsActualització As New clsMySqlActualització
    ''' <summary>
    ''' Id returned by CrearNouRegistre for the current row's update record. Zero means the insert
    ''' failed, and zGestionarResultats passes this value to Desar to rewrite the same record with
    ''' the outcome.
    ''' </summary>
    Private mActId
    Dim mQuants As Integer
    ''' <summary>
    ''' Installed versions read from the executables by zCarregar. They fill the grid's local
    ''' column, go into the update record as the previous version, and are handed to zDescarregar to
    ''' compare with the web version.
    ''' </summary>
    Dim mVersióGemWinInstalada As String
    Dim mVersióGemWinNetInstalada As String
    Dim mVersióGemCarInstalada As String
    Dim mVersióGwReportInstalada As String
    Dim mVersióSiiInstalada As String
    ''' <summary>
    ''' Web version of the row being processed. On success zGestionarResultats writes it into both
    ''' the update record and the licence.
    ''' </summary>
    Dim mVersióDisponible As String
    ''' <summary>
    ''' Download folder under the startup folder, with Update and BackUp subfolders inside it.
    ''' zDescarregar sets these paths, and zBackUp, zReplace and zDeleteUpdate read them, so those
    ''' three only work after zDescarregar has run.
    ''' </summary>
    Dim mCamíCarpetaDownload As String
    Dim mCamíCarpetaUpdate As String
    Dim mCamíCarpetaBackUp As String
    ''' <summary>
    ''' Zip name taken from the grid row. It is both the last part of the server path and the local
    ''' file name inside the download folder.
    ''' </summary>
    Dim mVerZip As String
    Dim mPrograma As String
    Dim mCamíArxiuDescarregar As String
    ''' <summary>
    ''' True only after Ctrl+F1. The version query then drops the availability filter and the
    ''' grouping, so it lists every stored version of each installed program.
    ''' </summary>
    Dim mVersionsTotes As Boolean

#Region "Declaracions MySQL"
    Dim mWinIdent As WindowsIdentity

    Private mMySqlConn As MySqlConnection

    Private mMySqlEmpAdapt As MySqlDataAdapter
    Private mMySqlEmpTable As DataTable
    Private mMySqlEmpRow As System.Data.DataRow

    Private mMySqlLlicAdapt As MySqlDataAdapter
    Private mMySqlLlicTable As DataTable
    Private mMySqlLlicRow As System.Data.DataRow

    Private mMySqlActuAdapt As MySqlDataAdapter
    Private mMySqlActuTable As DataTable
    Private mMySqlActuRow As System.Data.DataRow
    Private mMySqlActuCommandBuilder As MySqlCommandBuilder
    Private mMySqlActuPrimaryKeys(0) As Global.System.Data.DataColumn
    Private mSelect As String

#End Region

    ''' <summary>
    ''' Set only by the Connect button. FormClosing closes the connection only when this flag is
    ''' True.
    ''' </summary>
    Dim mMySqlOberta As Boolean
    ''' <summary>
    ''' The msg fields are filled in the chosen language by Load, and zGestionarResultats picks one
    ''' of them by result code.
    ''' </summary>
    Dim msgBackUp0 As String
    Dim msgDwnCancUsr As String
    Dim msgDwnZip0 As String
    Dim msgEmp0 As String
    Dim msgEmpUsr0 As String
    Dim msggwUbic0 As String
    Dim msgINS As String
    Dim msgNoAutor As String
    Dim msgSEL As String
    Dim msgUnZip0 As String
    Dim msgReplace0 As String
    Dim msgNoAutoritz As String
    Dim msgErrorGeneric As String
    Dim msgOK As String

    Private Sub frmGWnetUpdMain_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        '-------------------------------------------------------------------------
        'Quan el formulari es carrega del tot i ja està inicialitzat i visible
        '-------------------------------------------------------------------------
        Try
            ' Runs once. mWinIdent must be set before any update record is created, because both
            ' zCarregar and the Update button store its Name.
            If mPrimeraActivació Then
                mPrimeraActivació = False
                mWinIdent = WindowsIdentity.GetCurrent()

                ' The identification read from the registry in Load becomes the editable company
                ' and user fields that zCarregar validates and the update records store.
                txtLicEmpCodi.Text = pbLlicEmpresa
                txtLicUsuari.Text = pbLlicUsuari

            End If

        Catch ex As Exception
            MsgBox(Me.Name & " _Activated" & lblQuePassa.Text & vbNewLine & ex.Message)

        End Try

    End Sub

    ''' <summary>
    ''' Close and Dispose run only when the connection state is Open; zCarregar calls this before
    ''' replacing mMySqlConn.
    ''' </summary>
    Private Sub TancarMySQL()
        '------------------------------------------------------------------------------------------------------------------------
        'Subrutina que tanca la connexió amb la base de dades
        '------------------------------------------------------------------------------------------------------------------------
        If mMySqlConn.State = ConnectionState.Open Then
            mMySqlConn.Close()
            mMySqlConn.Dispose()

        End If

    End Sub


    Private Sub frmGWnetUpdMain_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        '-------------------------------------------------------------------------
        'Quan es tanca el formulari, serà només quan sortim del programa
        '-------------------------------------------------------------------------
        Try
            ' Loads started only through Ctrl+F1 leave mMySqlOberta False, so in that case this
            ' close step is skipped.
            If mMySqlOberta Then
                TancarMySQL()
            End If

        Catch ex As Exception
            MsgBox(Me.Name & " _FormClosing" & lblQuePassa.Text & vbNewLine & ex.Message)

        End Try

    End Sub


    Private Sub frmGWnetUpdMain_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        '------------------------------------------------------------------------------------------------------------------------------------------------
        'Tractament dels esdeveniments KeyDown
        '------------------------------------------------------------------------------------------------------------------------------------------------
        'Tecla Control+F1 > Mostrar totes les versions

        If e.KeyData = (Keys.Control Or Keys.F1) Then
            ' Marks the keystroke as consumed so no control handles it as well.
            e.Handled = True
            mVersionsTotes = True
            ' Unchecking fires chkSeleccio_CheckedChanged, which enables the grid and keeps only
            ' the first row selected. Disabling the box then keeps that single-row mode while
            ' zCarregar reloads the list with mVersionsTotes True.
            chkSeleccio.Checked = False
            chkSeleccio.Enabled = False
            zCarregar()

        End If

    End Sub

    Private Sub frmGWnetUpdMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        '-------------------------------------------------------------------------
        'Càrrega del formulari
        '-------------------------------------------------------------------------
        Dim mHiHaMySql As Boolean = False

        Try
            ' mHiHaMySql is True only while RegistreMySQL runs. The handler below therefore shows
            ' the missing-connector dialog and ends the application only when that call throws;
            ' any later error just shows a message.
            mHiHaMySql = True
            RegistreMySQL("MySQL")
            mHiHaMySql = False
            mMySqlOberta = False
            mVersionsTotes = False

            'Deixem l'altura al mínim.
            Me.Height = 225

            Dim mQuantesLlicències As Integer = 0

            mPrimeraActivació = True

            ' The company and user are each read from the first registry section and, when empty
            ' there, from the second. The initial language comes only from the second section.
            pbLlicEmpresa = GetSetting("GemWin", "Settings", "LlicEmpresa", "")
            If pbLlicEmpresa = "" Then pbLlicEmpresa = GetSetting("GemWinNet", "Settings", "CodiEmpresa", "")
            pbLlicUsuari = GetSetting("GemWin", "Settings", "LlicUsuari", "")
            If pbLlicUsuari = "" Then pbLlicUsuari = GetSetting("GemWinNet", "Settings", "UsuariGemWin", "")
            pbIdiomaInicial = GetSetting("GemWinNet", "Settings", "IdiomaInicial", "")

            ' "CA" and "AN" both select Catalan; any other value selects Spanish.
            mIdioma = IIf(pbIdiomaInicial = "CA" Or pbIdiomaInicial = "AN", "CA", "ES")

            lblQuePassa.Text = ""
            lblQuePassa.Refresh()

            lblEmpNom.Text = "-"
            lblEmpNom.Refresh()
            lblEmpActiu_Actualitzable.Text = "-"
            lblEmpActiu_Actualitzable.ForeColor = Color.Navy
            lblEmpActiu_Actualitzable.Refresh()
            lblLlicVal.Text = "-"
            lblLlicVal.ForeColor = Color.Navy
            lblLlicVal.Refresh()
            lblLlicUsuari.Text = "-"
            lblLlicUsuari.ForeColor = Color.Navy
            lblLlicUsuari.Refresh()

            ' The licences from LlicènciaGW are joined with ", " into one text. For example, two
            ' entries A and B give "A, B", and zCarregar compares that whole text with the
            ' database value LlicVal.
            pbLlicència = LlicènciaGW()
            txtLlicència.Text = ""
            If IsNothing(pbLlicència) = False Then
                For mQuantesLlicències = 0 To UBound(pbLlicència)
                    If mQuantesLlicències > 0 Then txtLlicència.Text &= ", "
                    txtLlicència.Text &= pbLlicència(mQuantesLlicències)
                Next
            End If

            ' The .net licence key is shown as stored in the registry; zCarregar checks it against
            ' LlicNet when the classic key is absent or does not match.
            pbLlicenciaNet = GetSetting("GemWinNet", "Settings", "ClauProducte", "")
            txtLlicenciaNet.Text = pbLlicenciaNet

            Me.Text = "TelriTo - GemWin Updater - ver. " & VersióFormat(Application.ProductVersion) & "     MySQL V 9.0.0"

            Dim f As New frmGWnetUpdComprova

            ' The Catalan branch sets only messages and dialog labels. The Spanish branch also
            ' rewrites the captions of the buttons, the checkbox and the group box.
            If mIdioma = "CA" Then
                msgBackUp0 = "Error eliminant el BackUp antic."
                msgDwnCancUsr = "Descàrrega cancelada per l'usuari."
                msgDwnZip0 = "Descàrrega del ZIP incompleta."
                msgEmp0 = "Identificació Empresa incorrecta."
                msgEmpUsr0 = "Identificació Empresa/Usuari incorrecta."
                msggwUbic0 = "El programa no existeix o no és a la ubicació actual."
                msgINS = "Error INSERT de base de dades."
                msgNoAutor = "Actualització no autoritzada."
                msgSEL = "Error SELECT de base de dades."
                msgUnZip0 = "Error desenzipant el fitxer ZIP."
                msgReplace0 = "Error substituint els fitxers definitius."
                msgErrorGeneric = "Error en el procés d'actualització"
                msgOK = "Actualització correcta."
                msgNoAutoritz = "Usuari no autoritzat."

                f.Label1.Text = "Hi ha hagut un error en la connexió a la base de dades MySQL"
                f.Label2.Text = "Comprova que:"
                f.Label3.Text = "- Tinguis connexió a internet"
                f.Label4.Text = "- Tinguis el conector MySQL Instal·lat, descarrega"
                f.Label5.Text = "- Que el Firewall i/o l'antivirus de l'equip no bloquegin la connexió a la base de dades"
            Else
                msgBackUp0 = "Error eliminando el BackUp antiguo."
                msgDwnCancUsr = "Descarga cancelada por el usuario."
                msgDwnZip0 = "Descarga del ZIP incompleta."
                msgEmp0 = "Identificación de Empresa incorrecta."
                msgEmpUsr0 = "Identificación de Empresa/Usuario incorrecta."
                msggwUbic0 = "El programa no existe o no se encuentra en la ubicación actual."
                msgINS = "Error INSERT de base de datos."
                msgNoAutor = "Actualización no autorizada."
                msgSEL = "Error SELECT de base de datos."
                msgUnZip0 = "Error desenzipando el fichero ZIP."
                msgReplace0 = "Error sustituyendo los ficheros definitivos."
                msgErrorGeneric = "Error en el proceso de actualización"
                msgOK = "Actualitzación correcta."
                msgNoAutoritz = "Usuario no autorizado."

                f.Label1.Text = "Ha habido un error en la conexión a la base de datos MySQL"
                f.Label2.Text = "Comprueba que:"
                f.Label3.Text = "- Tengas conexión a internet"
                f.Label4.Text = "- Tengas el conector MySQL Instalado, descarrega"
                f.Label5.Text = "- Que el Firewall y/o el antivirus del equipo no bloquee la connexión a la base de datos"

                btnConectar.Text = "Conectar"
                btnActualitzar.Text = "Actualizar"
                chkSeleccio.Text = "Todos"
                lblLlicencia.Text = "Licéncia"
                lblUsuari.Text = "Usuario"
                GrBxIdentificació.Text = "Datos de identificación de GemWin :"

            End If

        Catch ex As Exception
            MsgBox(Me.Name & " _Load " & lblQuePassa.Text & vbNewLine & ex.Message)
            If mHiHaMySql Then
                Dim f As New frmGWnetUpdComprova
                f.Label1.Text = "Falta el connector MySql"
                f.Label3.Visible = False
                f.Label5.Visible = False
                f.ShowDialog()
                f.Dispose()
                Application.Exit()
            End If


        End Try

    End Sub

    Private Sub btnActualitzar_Click(sender As Object, e As EventArgs) Handles btnActualitzar.Click
        '------------------------------------------------------------------------------------------
        'Proceso de actualización de GemWin 
        '------------------------------------------------------------------------------------------

        Try
            'proceso
            Dim mOK As Boolean = False
            Dim mVersióInstalada As String = ""

            ' Each selected row is handled in turn; with the select-all box checked, that is every
            ' listed program. This needs an earlier zCarregar that filled the grid, mClsEmpresa
            ' and mClsLlicència and left mMySqlConn open.
            For Each mRow As DataGridViewRow In ProgramsGridView.SelectedRows
                mPrograma = mRow.Cells("VerPrograma").Value
                ' The installed version chosen here is only stored as the previous version in the
                ' update record. The download step below reads its own copy from the matching
                ' field.
                Select Case mPrograma
                    Case "GWReport"
                        mVersióInstalada = mVersióGwReportInstalada
                    Case "GemWin"
                        mVersióInstalada = mVersióGemWinInstalada
                    Case "GemCar"
                        mVersióInstalada = mVersióGemCarInstalada
                    Case "SII"
                        mVersióInstalada = mVersióSiiInstalada
                End Select
                mVerZip = mRow.Cells("VerZip").Value
                mVersióDisponible = mRow.Cells("VerVersio").Value


                lblQuePassa.Text = IIf(mIdioma = "CA", "Cercant nou Id d'actualització", "Buscando nuevo Id de actualización")
                lblQuePassa.Refresh()
                lblQuePassa.Text = IIf(mIdioma = "CA", "Creant el registre d'actualització", "Creando el registro de actualización")
                lblQuePassa.Refresh()
                mActId = 0

                ' A record with result "PI" is written before anything is downloaded, so every
                ' attempt is logged even if a later step throws. zGestionarResultats later
                ' rewrites the same id with the final result.
                With mClsActualització
                    .Buidar()
                    .ActActualitzador = Application.ProductName
                    .ActActualitzadorVersio = VersióFormat(Application.ProductVersion)
                    .ActEmpCodi = txtLicEmpCodi.Text
                    .ActLlicUsuari = txtLicUsuari.Text
                    .ActObservacions = ""
                    .ActPrograma = mPrograma
                    .ActResultat = "PI"
                    .ActVersioDesc = mVerZip
                    .ActVersioAnt = mVersióInstalada
                    .ActWinPc = System.Net.Dns.GetHostName
                    .ActWinUser = Replace(mWinIdent.Name, "\", "··")
                    mActId = .CrearNouRegistre(mMySqlConn)

                    ' A zero id means the record could not be created. The whole loop then stops
                    ' and the connection is closed, so the remaining rows are not tried until
                    ' zCarregar opens a new connection.
                    If mActId = 0 Then
                        zGestionarResultats("INS")
                        mMySqlConn.Close()
                        Exit Sub

                    End If

                End With


                lblQuePassa.Text = IIf(mIdioma = "CA", "Comprovant llicència d'usuari", "Comprobando licencia de usuario")
                lblQuePassa.Refresh()
                ' Company data comes from the last zCarregar and is not reloaded per row.
                lblEmpNom.Text = mClsEmpresa.EmpNom

                btnConectar.Visible = False

                ' Both flags come from the last zCarregar. If either one is False, the row is
                ' recorded as NoAutoritz and the loop moves on to the next selected row without
                ' downloading.
                If mClsEmpresa.EmpActualitzable = False Or mClsLlicència.LlicPotActualitzar = False Then
                    zGestionarResultats("NoAutoritz")
                    Continue For

                End If


                Cursor.Current = Cursors.Default
                lblQuePassa.Text = IIf(mIdioma = "CA", "Descarregant l'actualització", "Descargando la actualización")
                lblQuePassa.Refresh()

                ' Names are compared in upper case, so each of the four known program names
                ' reaches zDescarregar with its own installed version. A name outside these four
                ' gets no download and no final result.
                Select Case mPrograma.ToUpper

                    Case "GwReport".ToUpper
                        'la versió instal.lada
                        If zDescarregar(mVersióGwReportInstalada) Then
                            ' The result rewrites the update record. On OK, zGestionarResultats
                            ' also stores the new version in the licence and saves the
                            ' identification to the registry.
                            zGestionarResultats("OK")
                        Else
                            zGestionarResultats("NOK")

                        End If

                    Case "GemWin".ToUpper
                        'la versió instal.lada
                        If zDescarregar(mVersióGemWinInstalada) Then
                            zGestionarResultats("OK")
                        Else
                            zGestionarResultats("NOK")

                        End If

                    Case "GemCar".ToUpper
                        'la versió instal.lada
                        If zDescarregar(mVersióGemCarInstalada) Then
                            zGestionarResultats("OK")
                        Else
                            zGestionarResultats("NOK")

                        End If

                    Case "SII".ToUpper
                        'la versió instal.lada
                        If zDescarregar(mVersióSiiInstalada) Then
                            zGestionarResultats("OK")
                        Else
                            zGestionarResultats("NOK")

                        End If

                End Select

            Next

            Cursor.Current = Cursors.Default

        Catch ex As Exception
            ' Any exception ends the whole loop here, including one raised before the Try in
            ' zDescarregar when a version string cannot be parsed, and then the connection-check
            ' dialog is shown.
            MsgBox(Me.Name & " Actualitzar_Click" & lblQuePassa.Text & vbNewLine & ex.Message)

            'Rollback de la operació.
            Dim f As New frmGWnetUpdComprova
            f.ShowDialog()
            f.Dispose()

            Exit Sub

        End Try

    End Sub

    Private Sub zCarregar()
        'Subrutina de carrega de dades MySql

        Try

            ' Status text is cleared first so that the error message in the handler below shows
            ' only the step reached in this load.
            lblQuePassa.Text = ""

            Cursor.Current = Cursors.WaitCursor
            lblQuePassa.Text = IIf(mIdioma = "CA", "Obrint connexió MySql", "Abriendo conexión MySQL")
            lblQuePassa.Refresh()

            ' Any earlier connection is closed first, so each load works on a fresh mMySqlConn.
            ' That connection stays open for the Update button and zGestionarResultats.
            If mMySqlConn IsNot Nothing Then TancarMySQL()
            mMySqlConn = New MySqlConnection
            mMySqlConn.ConnectionString = pbMySqlConnectionString
            mMySqlConn.Open()

            'Validació d'usuari
            lblQuePassa.Text = IIf(mIdioma = "CA", "Validació d'usuari", "Validación de usuario")
            lblQuePassa.Refresh()

            ' The result labels are reset before validation so that values from a previous load
            ' never remain when this one exits early.
            lblEmpNom.Text = "-"
            lblEmpNom.Refresh()
            lblEmpActiu_Actualitzable.Text = "-"
            lblEmpActiu_Actualitzable.ForeColor = Color.Navy
            lblEmpActiu_Actualitzable.Refresh()
            lblLlicVal.Text = "-"
            lblLlicVal.ForeColor = Color.Navy
            lblLlicVal.Refresh()
            lblLlicUsuari.Text = "-"
            lblLlicUsuari.ForeColor = Color.Navy
            lblLlicUsuari.Refresh()

            With mClsEmpresa
                ' The company code is trimmed and upper-cased before the lookup. An empty EmpCodi
                ' afterwards means that no company matched.
                .Carregar(mMySqlConn, UCase(Trim(txtLicEmpCodi.Text)))
                'En aquest moment estan carregades les dades de l'empresa

                If .EmpCodi <> "" Then
                    lblEmpNom.Text = .EmpNom
                    ' An inactive or non-updatable company stops the load here. The grid is not
                    ' refilled, the form keeps its height and no failure record is written.
                    If .EmpActiu = False Then
                        lblEmpActiu_Actualitzable.Text = "Inactiva"
                        lblEmpActiu_Actualitzable.BackColor = Color.Red
                        Exit Sub
                    End If

                    If .EmpActualitzable = False Then
                        lblEmpActiu_Actualitzable.Text = IIf(mIdioma = "CA", "No actualitzable", "No actualizable")
                        lblEmpActiu_Actualitzable.ForeColor = Color.Red
                        Exit Sub
                    End If

                    ' Both languages use "Actualit.", and later checks look only for the prefix
                    ' "Actuali". Appending module names therefore keeps the company counted as
                    ' updatable, e.g. "Actualit. + Cartera".
                    lblEmpActiu_Actualitzable.Text = IIf(mIdioma = "CA", "Actualit.", "Actualit.")
                    ' The module flags are read by zDescarregar, which deletes the report files of
                    ' modules not set here.
                    If .EmpCostos Then
                        lblEmpActiu_Actualitzable.Text &= IIf(mIdioma = "CA", " + CentresCost", " + CentrosCoste")
                        mEmpCostos = True
                    End If
                    If .EmpCartera Then
                        lblEmpActiu_Actualitzable.Text &= IIf(mIdioma = "CA", " + Cartera", " + Cartera")
                        mEmpCartera = True
                    End If
                    If .EmpAmortitzacions Then
                        lblEmpActiu_Actualitzable.Text &= IIf(mIdioma = "CA", " + Amortitzacions", " + Amortizaciones")
                        mEmpAmortitzacions = True
                    End If
                    If .EmpSII Then
                        lblEmpActiu_Actualitzable.Text &= IIf(mIdioma = "CA", " + SII", " + SII")
                        mEmpSII = True
                    End If
                Else
                    ' An unknown company does not stop the load. The label then fails the
                    ' "Actuali" test at the end, so a failed-identification record is written.
                    lblEmpNom.Text = IIf(mIdioma = "CA", "**1* NO EXISTEIX ***", "*** NO EXISTE ***")

                End If

            End With

            lblEmpNom.Refresh()
            lblEmpActiu_Actualitzable.Refresh()

            With mClsLlicència
                ' The licence is looked up with the company and user texts as typed. A LlicId of
                ' zero means no licence row was found.
                .Carregar(mMySqlConn, txtLicEmpCodi.Text, txtLicUsuari.Text)

                If .LlicId <> 0 Then
                    If .LlicPotActualitzar = False Then
                        lblLlicUsuari.Text = IIf(mIdioma = "CA", "No actualitzable", "No actualizable")
                        lblLlicUsuari.ForeColor = Color.Red
                        Exit Sub
                    End If

                    lblLlicUsuari.Text = IIf(mIdioma = "CA", "Actualitzable", "Actualizable")

                    ' Checks in order: the database has neither key; the local machine has neither
                    ' key; the classic key is present locally; only the .net key is present
                    ' locally. Each failing case marks the label red and stops before the version
                    ' list is loaded.
                    If .LlicVal = "" And .LlicNet = "" Then
                        lblLlicVal.Text = IIf(mIdioma = "CA", "Codi de llicència no trobat a la BD", "Código de licéncia no encontrado en la BD")
                        lblLlicVal.ForeColor = Color.Red
                        lblQuePassa.Text = IIf(mIdioma = "CA", "Codi de llicència no trobat a la BD", "Código de licéncia no encontrado en la BD")
                        lblQuePassa.Refresh()
                        Exit Sub

                    ElseIf txtLlicència.Text = "" And txtLlicenciaNet.Text = "" Then
                        lblLlicVal.Text = IIf(mIdioma = "CA", "Codi de llicència no trobat", "Código de licéncia no encontrado")
                        lblLlicVal.ForeColor = Color.Red
                        lblQuePassa.Text = IIf(mIdioma = "CA", "Codi de llicència no trobat", "Código de licéncia no encontrado")
                        lblQuePassa.Refresh()
                        Exit Sub

                    ElseIf txtLlicència.Text <> "" Then
                        ' When a classic key exists locally it must equal LlicVal exactly. For
                        ' example, a local "A, B" against a stored "A" fails unless the .net key
                        ' matches instead.
                        If .LlicVal = txtLlicència.Text Then
                            lblLlicVal.Text = IIf(mIdioma = "CA", "Actualitzable", "Actualizable")

                        ElseIf txtLlicenciaNet.Text <> "" Then
                            If .LlicNet = txtLlicenciaNet.Text Then
                                lblLlicVal.Text = IIf(mIdioma = "CA", "Actualitzable .net", "Actualizable .net")

                            Else
                                lblLlicVal.Text = IIf(mIdioma = "CA", "Codi de llicència .net erroni", "Código de licéncia .net erroneo")
                                lblLlicVal.ForeColor = Color.Red
                                lblQuePassa.Text = IIf(mIdioma = "CA", "Codi de llicència .net erroni", "Código de licéncia .net erroneo")
                                lblQuePassa.Refresh()
                                Exit Sub

                            End If

                        Else
                            lblLlicVal.Text = IIf(mIdioma = "CA", "Codi de llicència erroni", "Código de licéncia erroneo")
                            lblLlicVal.ForeColor = Color.Red
                            lblQuePassa.Text = IIf(mIdioma = "CA", "Codi de llicència erroni", "Código de licéncia erroneo")
                            lblQuePassa.Refresh()
                            Exit Sub
                        End If

                    Else
                        ' Only the .net key exists locally, so it alone must equal LlicNet.
                        If txtLlicenciaNet.Text <> "" Then
                            If .LlicNet = txtLlicenciaNet.Text Then
                                lblLlicVal.Text = IIf(mIdioma = "CA", "Actualitzable .net", "Actualizable .net")

                            Else
                                lblLlicVal.Text = IIf(mIdioma = "CA", "Codi de llicència .net erroni", "Código de licéncia .net erroneo")
                                lblLlicVal.ForeColor = Color.Red
                                lblQuePassa.Text = IIf(mIdioma = "CA", "Codi de llicència .net erroni", "Código de licéncia .net erroneo")
                                lblQuePassa.Refresh()
                                Exit Sub

                            End If

                        Else
                            lblLlicVal.Text = IIf(mIdioma = "CA", "Codi de llicència erroni", "Código de licéncia erroneo")
                            lblLlicVal.ForeColor = Color.Red
                            lblQuePassa.Text = IIf(mIdioma = "CA", "Codi de llicència erroni", "Código de licéncia erroneo")
                            lblQuePassa.Refresh()
                            Exit Sub
                        End If

                    End If

                Else
                    ' A missing licence does not stop the load. Its label fails the "Actuali"
                    ' test, so the failed-identification record is written further down.
                    lblLlicUsuari.Text = IIf(mIdioma = "CA", "*2** NO EXISTEIX ***", "*** NO EXISTE ***")
                    lblLlicUsuari.ForeColor = Color.Red

                End If

            End With

            lblQuePassa.Text = IIf(mIdioma = "CA", "Cercant la versió disponible", "Buscando la versión disponible")
            lblQuePassa.Refresh()
            ' Hidden until a grid row with a web version is entered, see
            ' ProgramsGridView_CellEnter.
            btnActualitzar.Visible = False

            'Carreguem llistat de productes GEMWIN NET disponibles
            Dim mSelect As String
            ' The counter starts at the four executables checked below and drops by one for each
            ' that is missing. The SII executable counts as missing only when the company has the
            ' SII option; zero means there is nothing to list.
            Dim mVerProgramesInstalats As Integer = 4
            Dim mRutaArxiu As String

            ' "(1=1)" lets every later condition be appended with "and" or "or" without checking
            ' whether it is the first one.
            If mVersionsTotes Then
                mSelect = "where (1=1)"
            Else
                mSelect = "where (1=1) and VerDisponible=1"
            End If

            ' The SII executable is looked for only when the company has that option.
            mRutaArxiu = Path.Combine(Application.StartupPath, "Sii.exe")
            If mEmpSII Then
                If File.Exists(mRutaArxiu) Then
                    mSelect &= " and ((verprograma='SII')"
                    mVersióSiiInstalada = System.Version.Parse(Diagnostics.FileVersionInfo.GetVersionInfo(mRutaArxiu).FileVersion).ToString

                Else
                    mVerProgramesInstalats -= 1

                End If
            End If

            mRutaArxiu = Path.Combine(Application.StartupPath, "GemWinNet.exe")
            If File.Exists(mRutaArxiu) Then
                ' The first program found opens the group with "and ((" and later ones add " or
                ' (". For example, with only GemWinNet.exe and GemCar.exe present, the result is
                ' "where (1=1) and VerDisponible=1 and ((verprograma='GemWin') or
                ' (verprograma='GemCar'))" once the group is closed below.
                If mSelect = "where (1=1)" Or mSelect = "where (1=1) and VerDisponible=1" Then
                    mSelect &= " and ((verprograma='GemWin')"
                Else
                    mSelect &= " or (verprograma='GemWin')"

                End If

                mVersióGemWinInstalada = Microsoft.VisualBasic.Left(Diagnostics.FileVersionInfo.GetVersionInfo(mRutaArxiu).ProductVersion, 8)

            Else
                mVerProgramesInstalats -= 1

            End If

            mRutaArxiu = Path.Combine(Application.StartupPath, "GemCar.exe")
            If File.Exists(mRutaArxiu) Then
                If mSelect = "where (1=1)" Or mSelect = "where (1=1) and VerDisponible=1" Then
                    mSelect &= " and ((verprograma='GemCar')"
                Else
                    mSelect &= " or (verprograma='GemCar')"

                End If

                mVersióGemCarInstalada = System.Version.Parse(Diagnostics.FileVersionInfo.GetVersionInfo(mRutaArxiu).FileVersion).ToString

            Else
                mVerProgramesInstalats -= 1

            End If

            mRutaArxiu = Path.Combine(Application.StartupPath, "GWReport.exe")
            If File.Exists(mRutaArxiu) Then
                If mSelect = "where (1=1)" Or mSelect = "where (1=1) and VerDisponible=1" Then
                    mSelect &= " and ((verprograma='GWReport')"
                Else
                    mSelect &= " or (verprograma='GWReport')"

                End If

                mVersióGwReportInstalada = Microsoft.VisualBasic.Left(Diagnostics.FileVersionInfo.GetVersionInfo(mRutaArxiu).ProductVersion, 8)

            Else
                mVerProgramesInstalats -= 1

            End If

            If mVerProgramesInstalats = 0 Then
                MsgBox("No hi ha cap aplicació instal·lada per actualirzar")
                Exit Sub

            End If


            ' When no program condition was appended, the where clause has no open group and is
            ' left as it is; otherwise the group opened by the first program is closed.
            If mSelect = "where (1=1)" Or mSelect = "where (1=1) and VerDisponible=1" Then
                mSelect = mSelect
            Else
                mSelect &= ")"

            End If

            ' A second connection is used only for the version list and closed right after Fill,
            ' so mMySqlConn stays open for the update records.
            Dim mMySqlDataConn As New MySqlConnection(pbMySqlConnectionString)
            mMySqlDataConn.Open()

            Dim mSQLstr As String
            If mVersionsTotes Then
                mSQLstr = "select verprograma,verversio, verzip FROM versions " & mSelect & " Order BY verprograma, verversio DESC"
            Else
                ' Grouping gives one row per program. MAX is taken separately on the version
                ' column and on the zip column.
                mSQLstr = "Select verprograma, Max(verversio) as verversio, MAX(verzip) as verzip From versions " & mSelect & " Group by verprograma Order BY verprograma"

            End If

            Dim mDataCmd As New MySqlDataAdapter(mSQLstr, mMySqlDataConn)

            Dim mDataTable As New DataTable
            mDataCmd.Fill(mDataTable)
            mMySqlDataConn.Close()
            ProgramsGridView.DataSource = mDataTable

            ' The unbound local-version column is added only when absent, so repeated loads do not
            ' create duplicates.
            If ProgramsGridView.Columns("VersióLocal") Is Nothing Then
                ProgramsGridView.Columns.Add("VersióLocal", "VersióLocal")

            End If

            ' Display order is program, local version, web version, zip name, set through
            ' DisplayIndex whatever order the query returns.
            Dim mCol As Integer = 0
            With ProgramsGridView.Columns("verprograma")
                .DisplayIndex = mCol
                .Visible = True
                .Width = 80
                .HeaderText = "Programa"
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            End With
            mCol += 1
            With ProgramsGridView.Columns("VersióLocal")
                .DisplayIndex = mCol
                .Visible = True
                .Width = 80
                .HeaderText = "VersióLocal"
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
            End With
            mCol += 1
            With ProgramsGridView.Columns("verversio")
                .DisplayIndex = mCol
                .Visible = True
                .Width = 80
                .HeaderText = "VersióWeb"
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
            End With
            mCol += 1
            With ProgramsGridView.Columns("verzip")
                .DisplayIndex = mCol
                .Visible = True
                .Width = 150
                .HeaderText = "mVerZip"
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
            End With

            ' Local versions are matched by exact program name. A row whose name differs in case
            ' keeps an empty local version.
            For Each row In ProgramsGridView.Rows
                If row.Cells("VerPrograma").Value = "SII" Then row.Cells("VersióLocal").Value = mVersióSiiInstalada
                If row.Cells("VerPrograma").Value = "GemWin" Then row.Cells("VersióLocal").Value = mVersióGemWinInstalada
                If row.Cells("VerPrograma").Value = "GemCar" Then row.Cells("VersióLocal").Value = mVersióGemCarInstalada
                If row.Cells("VerPrograma").Value = "GWReport" Then row.Cells("VersióLocal").Value = mVersióGwReportInstalada

            Next

            lblQuePassa.Text = ""
            lblQuePassa.Refresh()

            ' Both labels must start with "Actuali": "Actualit.", "Actualitzable", "Actualizable"
            ' and the ".net" variants all do. Only then is the form enlarged to show the grid and
            ' the Update button.
            If lblEmpActiu_Actualitzable.Text.StartsWith("Actuali") And lblLlicVal.Text.StartsWith("Actuali") Then
                Me.Height = 440
            Else

                Dim mActualització As New clsMySqlActualització
                With mActualització

                    .ActActualitzador = Application.ProductName
                    .ActActualitzadorVersio = VersióFormat(Application.ProductVersion)
                    .ActDataHora = aMySqlDateTime(Now)
                    .ActEmpCodi = txtLicEmpCodi.Text
                    .ActLlicUsuari = txtLicUsuari.Text
                    .ActObservacions = "IDENT.INCORRECTA - versions:"

                    Dim mVersioInstalada = mVersióGemWinInstalada
                    If mVersioInstalada <> "" Then
                        .ActObservacions &= " GW:" & mVersioInstalada
                    End If

                    mVersioInstalada = mVersióGemCarInstalada
                    If mVersioInstalada <> "" Then
                        .ActObservacions &= " GC:" & mVersioInstalada
                    End If

                    mVersioInstalada = mVersióGwReportInstalada
                    If mVersioInstalada <> "" Then
                        .ActObservacions &= " GR:" & mVersioInstalada
                    End If

                    mVersioInstalada = mVersióGemWinNetInstalada
                    If mVersioInstalada <> "" Then
                        .ActObservacions &= " GN:" & mVersioInstalada
                    End If

                    mVersioInstalada = mVersióSiiInstalada
                    If mVersioInstalada <> "" Then
                        .ActObservacions &= " SII:" & mVersioInstalada
                    End If


                    .ActPrograma = ""
                    .ActResultat = "EmpUsr0"
                    .ActVersioDesc = ""
                    .ActVersioAnt = ""
                    .ActWinPc = System.Net.Dns.GetHostName
                    .ActWinUser = Replace(mWinIdent.Name, "\", "··")
                    ' The returned id is not kept, so this record is never rewritten with a result
                    ' later.
                    .CrearNouRegistre(mMySqlConn)

                End With
            End If

        Catch ex As Exception
            MsgBox(Me.Name & " Conectar_Click" & lblQuePassa.Text & vbNewLine & ex.Message)

            'Rollback de la operació.
            Dim f As New frmGWnetUpdComprova
            f.ShowDialog()
            f.Dispose()

            Exit Sub

        End Try

    End Sub

    Private Sub btnConectar_Click(sender As Object, e As EventArgs) Handles btnConectar.Click
        'Controls la Connexió
        Try
            mMySqlOberta = True
            mVersionsTotes = False

            ' Checking the box fires chkSeleccio_CheckedChanged, which disables the grid.
            ' SelectAll runs again after zCarregar because replacing the data source drops the
            ' earlier selection.
            chkSeleccio.Checked = True
            chkSeleccio.Enabled = True

            zCarregar()
            ProgramsGridView.SelectAll()

        Catch ex As Exception
            MsgBox(Me.Name & " Conectar_Click" & lblQuePassa.Text & vbNewLine & ex.Message)

            'Rollback de la operació.
            Dim f As New frmGWnetUpdComprova
            f.ShowDialog()
            f.Dispose()

            Exit Sub

        End Try

    End Sub

    Public Function VersióFormat(xVersió As String) As String
        '-----------------------------------------------------------------------------
        'Torna la versió que entrem en format "00.00.00.00"
        '-----------------------------------------------------------------------------
        Dim mResultat As String = ""

        Try
            Dim mDades() As String
            Dim mPart As String

            mDades = Split(xVersió, ".")
            mPart = ""
            For Each mPart In mDades
                If Len(mPart) < 2 Then mPart = Microsoft.VisualBasic.Right("00" & mPart, 2)
                If mResultat <> "" Then mResultat &= "."
                mResultat &= mPart
            Next

        Catch ex As Exception
            MsgBox(Me.Name & " VersióFormat" & vbNewLine & ex.Message)

        End Try

        ' On an exception, the text built up to that point is returned after the message.
        Return mResultat

    End Function

    Private Function zBackUp() As Boolean
        '------------------------------------------------------------------------------
        'Copiar tots els fitxers de la carpeta de l'aplicació a mCamíCarpetaBackUp
        '------------------------------------------------------------------------------
        zBackUp = False

        Try
            Dim mArxiu As String
            Dim mArxiuDstn As String

            'Esborrem tots els arxius del backup
            Dim mFilesDelete As String() ' Get a static array containing the full path of all
            ' the files in the specified directory.

            mFilesDelete = System.IO.Directory.GetFiles(mCamíCarpetaBackUp)
            ' Only the top-level files of the backup folder are deleted, so the backup then holds
            ' just this run's copy.
            For Each mArxiu In mFilesDelete
                File.Delete(mArxiu)
                lblQuePassa.Text = "Delete " & vbNewLine & mArxiu
                lblQuePassa.Refresh()
            Next

            'Copiem els fitxers de la carpeta de l'aplicació al backup
            Dim mFiles As String() ' Get a static array containing the full path of all
            ' the files in the specified directory.

            mFiles = System.IO.Directory.GetFiles(Application.StartupPath)
            ' Only top-level files of the startup folder are copied, with overwrite. The Download
            ' folder and its BackUp subfolder are not files, so the backup never copies itself.
            For Each mArxiu In mFiles
                mArxiuDstn = Path.Combine(mCamíCarpetaBackUp, Path.GetFileName(mArxiu))
                File.Copy(mArxiu, mArxiuDstn, True)
                lblQuePassa.Text = "Copy " & vbNewLine & mArxiu & vbNewLine & "to   " & vbNewLine & mCamíCarpetaBackUp
                lblQuePassa.Refresh()
            Next

            zBackUp = True

        Catch ex As Exception

            ' Any failure shows the message and returns False. Files already deleted or copied
            ' stay that way, and zDescarregar then records BackUp0 without replacing anything.
            MsgBox(Me.Name & " zBackUp" & vbNewLine & ex.Message)

        End Try

    End Function

    Private Sub zGestionarResultats(xTipus As String)
        '--------------------------------------------------------------------------------------
        'Subrutina de gestió dels errors que es produeixis
        '--------------------------------------------------------------------------------------
        Dim mMsg As String = ""

        Try
            ' Result codes match the ones used by the Update button and zDescarregar, and each
            ' maps to one of the message texts chosen in Load.
            Select Case xTipus
                Case "BackUp0"
                    mMsg = msgBackUp0
                Case "DwnCancUsr"
                    mMsg = msgDwnCancUsr
                Case "DwnZip0"
                    mMsg = msgDwnZip0
                Case "Emp0"
                    mMsg = msgEmp0
                Case "EmpUsr0"
                    mMsg = msgEmpUsr0
                Case "gwUbic0"
                    mMsg = msggwUbic0
                Case "INS"
                    mMsg = msgINS
                Case "NoAutor"
                    mMsg = msgNoAutor
                Case "SEL"
                    mMsg = msgSEL
                Case "UnZip0"
                    mMsg = msgUnZip0
                Case "Replace0"
                    mMsg = msgReplace0
                Case "NOK"
                    mMsg = msgErrorGeneric
                Case "OK"
                    mMsg = msgOK
                Case "NoAutoritz"
                    mMsg = msgNoAutoritz

            End Select

            MsgBox(mMsg)

            ' INS and SEL are database errors, so the update record is not rewritten for them.
            ' Every other code becomes the result stored under mActId.
            If xTipus <> "INS" And xTipus <> "SEL" Then
                mClsActualització.ActResultat = xTipus
                ' Only a successful update moves the licence's last version forward and stores the
                ' web version in the record, through the open mMySqlConn.
                If xTipus = "OK" Then
                    mClsActualització.ActVersioDesc = mVersióDisponible
                    mClsLlicència.LlicUltVersio = mVersióDisponible
                    mClsLlicència.ActualitzarVersio(txtLicEmpCodi.Text, txtLicUsuari.Text, mMySqlConn)

                End If
                mClsActualització.Desar(CLng(mActId), mMySqlConn)

            End If

            ' Saving the identification only on success means the next Load pre-fills the company
            ' and user that last worked.
            If xTipus = "OK" Then
                SaveSetting("GemWin", "Settings", "LlicEmpresa", txtLicEmpCodi.Text)
                SaveSetting("GemWin", "Settings", "LlicUsuari", txtLicUsuari.Text)

            End If

        Catch ex As Exception
            MsgBox(Me.Name & " zGestionarResultats" & vbNewLine & lblQuePassa.Text & vbNewLine & ex.Message)

        End Try


    End Sub

    Private Function zDeleteUpdate() As Boolean
        '------------------------------------------------------------
        'Eliminem la carpeta update
        '------------------------------------------------------------

        zDeleteUpdate = False

        Try
            If Directory.Exists(mCamíCarpetaUpdate) Then
                ' The recursive delete removes the unpacked files together with any subfolders the
                ' zip created.
                Directory.Delete(mCamíCarpetaUpdate, True)

            End If

        Catch ex As Exception
            MsgBox(Me.Name & " zDeleteUpdate" & vbNewLine & ex.Message)

        End Try

        Return zDeleteUpdate

    End Function

    Private Function zDescarregar(xVersióInstalada As String) As Boolean
        '------------------------------------------------------------------------------------------------------------
        'Descarrega la última versió del arxiu zip que conté la versió de la base de dades
        '------------------------------------------------------------------------------------------------------------
        Dim mMsg As String

        If New Version(mVersióDisponible) > New Version(xVersióInstalada) Then
            mMsg = IIf(mIdioma = "CA", "Hi ha disponible una versió més moderna.", "Está disponible una versión más moderna.")
        Else
            mMsg = IIf(mIdioma = "CA", "Ja teniu instal·lada la versió més moderna.", "Ya tiene instalada la versió más moderna.")
        End If
        mMsg &= vbNewLine & vbNewLine & IIf(mIdioma = "CA", "Voleu procedir a la descàrrega del " & mPrograma & "?", "Desea proceder a la descarga del " & mPrograma & "?")
        ' Answering No records DwnCancUsr and returns False. The caller then also records NOK, so
        ' the update record ends with NOK.
        If MsgBox(mMsg, vbYesNo) = vbYes Then
            zDescarregar = True

        Else
            zGestionarResultats("DwnCancUsr")
            zDescarregar = False
            Exit Function

        End If

        Try
            Cursor.Current = Cursors.WaitCursor

            'Comproven la ruta actual
            Dim mCamíCarpeta As String
            ' The program's executable must exist in the startup folder, because zReplace copies
            ' the new files there.
            mCamíCarpeta = Path.Combine(Application.StartupPath, mPrograma & ".exe")
            If Not File.Exists(mCamíCarpeta) Then
                zGestionarResultats("gwUbic0")
                zDescarregar = False
                Exit Function

            End If


            'Eliminem els fitxers de la carpeta de download.
            mCamíCarpetaDownload = Path.Combine(Application.StartupPath, "Download")
            ' Only files directly in Download are deleted. The Update folder is emptied next, and
            ' BackUp is emptied by zBackUp.
            If Not Directory.Exists(mCamíCarpetaDownload) Then
                Directory.CreateDirectory(mCamíCarpetaDownload)
            Else
                Dim Dir As DirectoryInfo
                Dir = New DirectoryInfo(mCamíCarpetaDownload)
                Dim fi As FileInfo
                ' i als arxius de la carpeta.
                For Each fi In Dir.GetFiles()
                    fi.Delete()
                Next
            End If

            mCamíCarpetaUpdate = Path.Combine(mCamíCarpetaDownload, "Update")
            If Not Directory.Exists(mCamíCarpetaUpdate) Then
                Directory.CreateDirectory(mCamíCarpetaUpdate)
            Else
                Dim Dir As DirectoryInfo
                Dir = New DirectoryInfo(mCamíCarpetaUpdate)
                Dim fi As FileInfo
                ' i als arxius de la carpeta.
                For Each fi In Dir.GetFiles()
                    fi.Delete()
                Next
            End If

            mCamíCarpetaBackUp = Path.Combine(mCamíCarpetaDownload, "BackUp")
            If Not Directory.Exists(mCamíCarpetaBackUp) Then
                Directory.CreateDirectory(mCamíCarpetaBackUp)
            End If


            'Definim el camí de l'arxiu que descarreguem.
            mCamíArxiuDescarregar = Path.Combine(mCamíCarpetaDownload, mVerZip)
            If File.Exists(mCamíArxiuDescarregar) Then
                File.Delete(mCamíArxiuDescarregar)
            End If
            lblQuePassa.Text = "Download " & vbNewLine & mVerZip
            lblQuePassa.Refresh()
            ' The server base address is read from the registry, with a built-in default, and the
            ' zip name is appended under "/GW_Update/".
            My.Computer.Network.DownloadFile(GetSetting("GWnetUpd", "Settings", "ServidorActualitzacions", "http://updates.example") & "/GW_Update/" & mVerZip, mCamíArxiuDescarregar, "YOUR_USERNAME", "YOUR_PASSWORD")

            'Descomprimim el fixer i eliminem el zip.
            If File.Exists(mCamíArxiuDescarregar) Then
                lblQuePassa.Text = "Unzip " & vbNewLine & mVerZip
                lblQuePassa.Refresh()

                ' The zip is unpacked into the Update folder. The next check treats a zip that
                ' still exists as a failed unzip.
                Descomprimir(mCamíCarpetaUpdate, mCamíArxiuDescarregar, True, False)

                'Teoricament ja hem eliminar l'arxiu en descomprimir-lo. Si no el trobem és que tot és correcte. 
                'Si el tornem a trobar hi ha hagut un error en descomprimir-lo.
                If File.Exists(mCamíArxiuDescarregar) Then
                    zGestionarResultats("UnZip0")
                    zDescarregar = False
                Else
                    ' The backup is taken before the files are replaced. The Update folder is
                    ' removed only after a successful replace, and the result of that removal is
                    ' ignored.
                    If zBackUp() Then
                        If zReplace() Then
                            zDeleteUpdate()

                        Else
                            zGestionarResultats("Replace0")
                            zDescarregar = False

                        End If

                    Else
                        zGestionarResultats("BackUp0")
                        zDescarregar = False

                    End If

                End If
                ' Report cleanup runs whenever the zip was downloaded, whatever the outcome of the
                ' unzip, backup and replace steps.
                Dim arxiu As String
                Dim c As String

                ' Each flag is raised by zCarregar only when the company has that module. When it
                ' is not raised, the matching report file is removed from the startup folder.
                If mEmpCostos = False Then
                    'Si no té la opció d'accedir a centres de costos, ens carreguem l'informe per si l'operari el demana per teclat
                    arxiu = "\centres.rpt"
                    c = Application.StartupPath & arxiu
                    If File.Exists(c) Then
                        File.Delete(c)
                    End If
                End If

                If mEmpCartera = False Then
                    'Si no té la opció d'accedir a la cartera, ens carreguem l'informe per si l'operari el demana per teclat
                    arxiu = "\ccCartera.rpt"
                    c = Application.StartupPath & arxiu
                    If File.Exists(c) Then
                        File.Delete(c)
                    End If
                End If

                If mEmpAmortitzacions = False Then
                    'Si no té la opció d'accedir a les amortitzacions, ens carreguem l'informe per si l'operari el demana per teclat
                    arxiu = "\ImmobilitzatGeneral.rpt"
                    c = Application.StartupPath & arxiu
                    If File.Exists(c) Then
                        File.Delete(c)
                    End If
                End If

            Else
                zGestionarResultats("DwnZip0")
                zDescarregar = False

            End If

            ' A download failure throws inside DownloadFile and goes to the handler below instead
            ' of reaching the DwnZip0 branch.
            Cursor.Current = Cursors.Default

        Catch ex As Exception
            Cursor.Current = Cursors.Default
            MsgBox(Me.Name & " zDescarregar" & vbNewLine & ex.Message)
            ' An exception returns False without a result code here; the caller then records NOK.
            zDescarregar = False

        End Try

    End Function

    Private Function zReplace() As Boolean
        '----------------------------------------------------------------------------------------------------------
        'Eliminem els fitxers, actualitzables, continguts a la carpeta de l'aplicació i els substuim pels 
        'revisats que tenim a la carpeta update
        '----------------------------------------------------------------------------------------------------------

        zReplace = False

        Try
            Dim mArxiu As String
            Dim mArxiuDstn As String

            'Copiem els fitxers de la carpeta update a la carpeta de l'aplicació
            Dim mFiles As String() ' Get a static array containing the full path of all
            ' the files in the specified directory.

            mFiles = System.IO.Directory.GetFiles(mCamíCarpetaUpdate)
            ' Every top-level file of the Update folder overwrites its namesake in the startup
            ' folder. Subfolders in the zip are not copied, and files not included in the update
            ' stay in place.
            For Each mArxiu In mFiles
                mArxiuDstn = Path.Combine(Application.StartupPath, Path.GetFileName(mArxiu))
                File.Copy(mArxiu, mArxiuDstn, True)
                lblQuePassa.Text = "Copy " & vbNewLine & mArxiu & vbNewLine & "to   " & vbNewLine & mCamíCarpetaBackUp
                lblQuePassa.Refresh()
            Next

            zReplace = True

        Catch ex As Exception
            ' On failure, part of the files may already be replaced; the previous files remain in
            ' the BackUp folder made by zBackUp.
            MsgBox(Me.Name & " zReplace" & vbNewLine & ex.Message)

        End Try

    End Function

    Private Sub ProgramsGridView_CellEnter(sender As Object, e As DataGridViewCellEventArgs) Handles ProgramsGridView.CellEnter
        'S'ha entrat a la línia del grid, tornem a mostrar el botó de les actualitzacions.
        Try
            ' Hidden first, so leaving a valid row for an empty one hides the button again.
            btnActualitzar.Visible = False
            ' Appending an empty string lets an empty database value compare as an empty text. The
            ' button then appears only for rows with a web version while the company label still
            ' starts with "Actuali".
            If ProgramsGridView.Rows(e.RowIndex).Cells("verversio").Value & "" <> "" Then
                If lblEmpActiu_Actualitzable.Text.StartsWith("Actuali") Then
                    btnActualitzar.Visible = True
                End If
            End If

        Catch ex As Exception
            MsgBox(Me.Name & " dgv1_CellEnter" & vbNewLine & ex.Message)

        End Try

    End Sub

    Private Sub chkSeleccio_CheckedChanged(sender As Object, e As EventArgs) Handles chkSeleccio.CheckedChanged
        '------------------------------------------------------------------------
        'Canvi de chk de selecció.
        '------------------------------------------------------------------------
        ProgramsGridView.Enabled = Not chkSeleccio.Checked

        ' When checked, the grid is locked and every row selected, so the Update button handles
        ' all listed programs. When unchecked, the grid is enabled with just the first row
        ' selected, and an empty grid is left untouched.
        If chkSeleccio.Checked Then
            ProgramsGridView.SelectAll()

        Else
            If ProgramsGridView.RowCount > 0 Then
                ProgramsGridView.ClearSelection()
                ProgramsGridView.Rows(0).Selected = True

            End If

        End If

    End Sub

End Class
