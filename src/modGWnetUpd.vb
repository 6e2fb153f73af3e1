Module modGWnetUpd

    ' Constants

    Public pbDataBuida As Date = #1/1/0100#

    Public pbLlicEmpresa As String = ""
    Public pbLlicUsuari As String = ""
    Public pbIdiomaInicial As String = ""
    Public pbLlicència As String()
    Public pbLlicenciaNet As String = ""

    Public pbMySqlServer As String = GetSetting("GWnetUpd", "Settings", "ServidorMySql", "db.example")
    Public pbMySqlDatabase As String = "gemwin_gemwin"
    Public pbMySqlUsuari As String = "app_user"
    Public pbMySqlParaulaDePas As String = "<password>"
    ''' <summary>
    ''' Built once when the module initialises, from the four fields above. Assigning those fields
    ''' later does not change this string. Convert Zero Datetime makes MySQL zero dates read back as
    ''' DateTime.MinValue instead of raising an error.
    ''' </summary>
    Public pbMySqlConnectionString As String = "server=" & pbMySqlServer & ";database=" & pbMySqlDatabase & ";user id=" & pbMySqlUsuari & ";password=" & pbMySqlParaulaDePas & ";Convert Zero Datetime=True"

    Public mEmpCostos = False
    Public mEmpCartera = False
    Public mEmpAmortitzacions = False
    Public mEmpSII = False


    Public Sub DescarregarArchiuFTP(xLocal As String, xRemot As String, xHost As String, xUser As String, xPassword As String)

        '''' Obrim una comunicació amb el modules de gestió de comunicació amb els servidors FTP
        Dim xRequeritorFTP As System.Net.FtpWebRequest = Nothing
        '''' Creem l'adreça d'accés a la nostra zona FTP
        Dim xURL As String = xHost & "/" & xRemot
        Dim xResposta
        Dim xStreamResposta As System.IO.Stream

        xRequeritorFTP = DirectCast(System.Net.WebRequest.Create(xURL), System.Net.FtpWebRequest)
        ''''' Entrem credencials de connexió
        xRequeritorFTP.Credentials = New System.Net.NetworkCredential(xUser, xPassword)
        ''''' No mantenim la connexió oberta
        xRequeritorFTP.KeepAlive = False
        ''''' Mètode de connexió. Per a la descarrega utilitzem read binary
        xRequeritorFTP.UseBinary = True
        ''''' Presetem la comanda amb "RETR --> read file"
        xRequeritorFTP.Method = "RETR"

        Try
            ''''' Obtenir la resposta des del servidor
            xResposta = DirectCast(xRequeritorFTP.GetResponse(), System.Net.FtpWebResponse)
            '''' Passem la resposta a "stream" mitjançant l'objecte Stream que proporciona el servidor remot
            xStreamResposta = xResposta.GetResponseStream()

            '''' Obrim un stream de sortida local
            Using xStreamSortida As IO.FileStream = New IO.FileStream(xLocal, IO.FileMode.Create)
                Dim xBytesConsumits As Integer = 0
                Dim xMemòria(2047) As Byte

                ''''' Fer la còpia de l'arxiu en bytes
                Do
                    ' Read returns 0 only at the end of the stream. The last pass writes zero
                    ' bytes and then ends the loop.
                    xBytesConsumits = xStreamResposta.Read(xMemòria, 0, xMemòria.Length)
                    xStreamSortida.Write(xMemòria, 0, xBytesConsumits)

                Loop While xBytesConsumits <> 0

                ''''' Tancar els streams del servidor i local
                xStreamResposta.Close()
                xStreamSortida.Flush()
                xStreamSortida.Close()

            End Using

            ''''' Close the Filestream
            xStreamResposta.Close()
            '''' Tancar el request des del servidor
            xResposta.Close()

            '''' Mostrar per pantalla
        Catch ex As Exception
            ' Any failure shows a message and the sub returns normally, so the caller cannot tell
            ' a download failed. The local file may already exist and be partly written.
            If xResposta IsNot Nothing Then xResposta.Close()
            MsgBox(ex.Message)
        End Try

    End Sub


    ''' <summary>
    ''' Every file entry is written straight into directorio with its folder path dropped, so entries
    ''' with the same file name overwrite each other. Folder entries are skipped.
    ''' </summary>
    Public Sub Descomprimir(directorio As String, Optional zipFic As String = "", Optional eliminar As Boolean = False, Optional renombrar As Boolean = False)

        Dim strmZipInputStream As ICSharpCode.SharpZipLib.Zip.ZipInputStream
        Dim streamWriter As System.IO.FileStream

        Try

            '''' Directorio de salida 
            Dim sDirectorioSalida As String

            '''' Verificar si existe algun .zip en la ruta especificada
            If Not zipFic.ToLower.EndsWith(".zip") Then
                ' A zipFic without the .zip ending is taken as a folder, and the first .zip found
                ' in it is used. If there is none, the index fails and the error message is shown.
                zipFic = System.IO.Directory.GetFiles(zipFic, "*.zip")(0)
            End If

            '''' Si el directorio de salida es vacío se pone en el directorio actual
            If directorio = String.Empty Then directorio = "."

            '''' Creacion del flujo de entrada zip.
            strmZipInputStream = New ICSharpCode.SharpZipLib.Zip.ZipInputStream(System.IO.File.OpenRead(zipFic))

            '''' Recorremos todos los archivos del .zip
            While True

                '''' Obtener archivo actual.
                Dim objZipEntry As ICSharpCode.SharpZipLib.Zip.ZipEntry = strmZipInputStream.GetNextEntry

                '''' Hemos llegado al final.
                If objZipEntry Is Nothing Then

                    '''' Forzamos la salida.
                    Exit While
                End If

                If objZipEntry.IsDirectory Then Continue While

                ' Ruta de salida
                sDirectorioSalida = directorio & "\" & System.IO.Path.GetFileName(objZipEntry.Name)

                ' 1. Se crea el fichero en el disco
                Try
                    ' Trabajamos con ficheros
                    streamWriter = System.IO.File.Create(sDirectorioSalida)
                Catch ex As System.IO.DirectoryNotFoundException
                    '''' Crear el directorio por si no existe
                    System.IO.Directory.CreateDirectory(System.IO.Path.GetDirectoryName(sDirectorioSalida))
                    '''' Crear archivo 
                    streamWriter = System.IO.File.Create(sDirectorioSalida)

                End Try

                ' 2. Se escribe en el fichero de salida.
                Dim objMemoria(2048) As Byte
                Dim intTamañoLeido As Integer

                Do

                    '''' Leer datos
                    intTamañoLeido = strmZipInputStream.Read(objMemoria, 0, objMemoria.Length)

                    '''' Escribir datos al archivo salida.
                    If intTamañoLeido > 0 Then
                        streamWriter.Write(objMemoria, 0, intTamañoLeido)
                    Else
                        Exit Do
                    End If

                Loop

                '''' Cerrar el flujo de salida
                streamWriter.Close()

            End While

            ''''' Close the zip file.
            strmZipInputStream.Close()

            If renombrar Then
                ' This runs before the delete, so with both flags the archive survives under the
                ' new name. If that name already exists, File.Copy throws, the message is shown
                ' and the delete is skipped.
                System.IO.File.Copy(zipFic, zipFic & ".descomprimido")
            End If

            If eliminar Then
                System.IO.File.Delete(zipFic)
            End If

        Catch ex As System.Exception
            If streamWriter IsNot Nothing Then streamWriter.Close()
            If strmZipInputStream IsNot Nothing Then strmZipInputStream.Close()
            ''''' Mostrar por pantalla
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Collects the REG_SZ value named Key from each subkey under KeyPath in HKLM, read through WMI
    ''' StdRegProv. Returns Nothing when nothing is found or on any error.
    ''' </summary>
    Public Function LlicènciaGW() As String()

        ' Object WmiRegistry (win32Registry) will get the key value from reg
        ' Microsoft Windows Management Instrumentation (http://msdn.microsoft.com/en-us/library/ms586407.aspx)

        Dim xLlicències(10) As String
        Dim xi = 0
        Dim xj = 0

        Try

            Dim computer As String = "."

            Dim objWMIReg As Object

            '''' Foro constants provided by Windows Management Instrumentation (WMI) 
            '''' WMI Classes --> Namespace: root\default
            '''' Class --> StdRegProv
            '''' Methods --> ...
            '''' http://msdn.microsoft.com/en-us/library/cc247298
            Dim HKEY_LOCAL_MACHINE As Object = &H80000002

            Dim KeyPath As String = "SOFTWARE\Dravora Soft"
            Const RegKey = "."

            Dim strPath As String = ""
            Dim strKey As String = ""
            Dim strValue As String = ""
            Dim strData As String = ""
            Dim strName As String = ""

            Dim arrEnumValues() As Object = Nothing
            Dim arrTypes() As Object = Nothing

            objWMIReg = GetObject("winmgmts:{impersonationLevel=impersonate}!\\" & computer & "\root\default:StdRegProv")

            Dim arrSubKeys() As Object = Nothing

            ' Call the EnumKey method and provide variables
            ' for the return values.
            Try
                objWMIReg.EnumKey(HKEY_LOCAL_MACHINE, KeyPath, arrSubKeys)
            Catch ex As Exception
                ' Returns Nothing silently, without the message box used below.
                Exit Function
            End Try

            For Each strSubKey As Object In arrSubKeys

                strPath = KeyPath & "\" & strSubKey

                ' Call the EnumValues method providing a variables for the return values.
                objWMIReg.EnumValues(HKEY_LOCAL_MACHINE, strPath, arrEnumValues, arrTypes)

                ' arrEnumValues and arrTypes are parallel, so index i gives the name and type of
                ' the same value.
                For i = LBound(arrEnumValues) To UBound(arrEnumValues)
                    strValue = arrEnumValues(i)

                    Select Case arrTypes(i)
                        ' Only string values are checked, and the name match is case-insensitive
                        ' through UCase.
                        Case 1 ' REG_SZ

                            '''' En la variable strValue es quedaria amb la clau
                            ' Call the GetStringValue method using variables for the return value.
                            objWMIReg.GetStringValue(HKEY_LOCAL_MACHINE, strPath, strValue, strData)

                            '''' La clau que volem es diu Key = strData
                            If UCase(strValue) = "KEY" Then
                                '''' We get it
                                xLlicències(xi) = strData
                                ' The array holds at most 11 keys. A twelfth overflows it, the
                                ' error is caught and Nothing is returned.
                                xi += 1
                            End If

                    End Select
                Next

            Next

            If xi > 0 Then
                ' Trims to the keys found: with 3 keys the result has indices 0 to 2.
                ReDim Preserve xLlicències(xi - 1)
                Return xLlicències
            End If

        Catch ex As Exception
            MsgBox(" _LlicenciaGW() " & vbCrLf & ex.Message, MsgBoxStyle.Exclamation)
        End Try

    End Function


#Region "RegistreMySQL "

    Public Sub RegistreMySQL(xClau As String)

        Dim mConMySQL As New MySql.Data.MySqlClient.MySqlConnection

    End Sub

#End Region

End Module
