Imports System.IO
Imports System.Reflection
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' Drives the program's own window as a user would, on an STA thread, answering its message boxes.
Module Ui
    ''' <summary>
    ''' Text or name of each modal dialog that AnswerDialogs closed during the current test; OnSta
    ''' clears it.
    ''' </summary>
    Public Msgs As New List(Of String)
    ''' <summary>
    ''' Result given to every modal dialog. OnSta resets it to Yes, and a test may change it before
    ''' the dialog appears.
    ''' </summary>
    Public Answer As DialogResult
    ''' <summary>
    ''' Folder of the running exe, where Reset lays out the programs and the update tests look for
    ''' their results.
    ''' </summary>
    Public ReadOnly Here As String = Application.StartupPath
    Public ReadOnly Www As String = Path.Combine(Path.GetTempPath(), "gwnetupd-www")
    ''' <summary>
    ''' Lets Field, SetField and Run reach the form's private instance members.
    ''' </summary>
    Private ReadOnly Flags As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance
    ''' <summary>
    ''' One HTTP server process shared by all tests. The first Serve starts it, and it is killed
    ''' when the test process exits.
    ''' </summary>
    Private mServer As Process
    ''' <summary>
    ''' Registry subkeys created by Install, which OnSta deletes after each test.
    ''' </summary>
    Private ReadOnly mKeys As New List(Of String)

    ''' <summary>
    ''' Runs the test body on a new STA thread, as WinForms needs, and blocks until that thread
    ''' ends.
    ''' </summary>
    Sub OnSta(body As Action)
        Dim err As Exception = Nothing
        Msgs.Clear()
        Answer = DialogResult.Yes
        Dim th As New Thread(Sub()
                                 ' This timer ticks on the thread's own message loop, so it also
                                 ' fires while a dialog runs its modal loop and can close that
                                 ' dialog.
                                 Dim t As New System.Windows.Forms.Timer With {.Interval = 100}
                                 AddHandler t.Tick, AddressOf AnswerDialogs
                                 t.Start()
                                 Try
                                     body()
                                 Catch ex As Exception
                                     ' The exception is kept so that cleanup still runs on this
                                     ' thread and the caller can rethrow it.
                                     err = ex
                                 End Try
                                 ' The forms are copied to a list first, because closing one
                                 ' changes OpenForms during the loop.
                                 For Each fm In Application.OpenForms.Cast(Of Form).ToList()
                                     fm.Close()
                                 Next
                                 For Each key In mKeys
                                     ' False makes an already missing key no error.
                                     Microsoft.Win32.Registry.LocalMachine.DeleteSubKeyTree(key, False)
                                 Next
                                 mKeys.Clear()
                                 t.Dispose()
                             End Sub)
        th.SetApartmentState(ApartmentState.STA)
        th.Start()
        th.Join()
        ' ExceptionDispatchInfo rethrows with the original stack trace, so the failure points into
        ' the test body.
        If err IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(err).Throw()
    End Sub

    Private Sub AnswerDialogs(sender As Object, e As EventArgs)
        For Each fm In Application.OpenForms.Cast(Of Form).ToList()
            ' DialogResult None marks a dialog that is still waiting; setting it closes the modal
            ' form with Answer.
            If fm.Modal AndAlso fm.DialogResult = DialogResult.None Then
                ' A message box's text is read from a private msgbox_text field when the form's
                ' type has one; otherwise the form's name is recorded.
                Msgs.Add(If(fm.GetType().GetField("msgbox_text", Flags)?.GetValue(fm), fm.Name))
                fm.DialogResult = Answer
            End If
        Next
    End Sub

    ' Installs licence keys on this machine, one product each, where LlicènciaGW looks for them; OnSta removes them.
    Sub Install(ParamArray keys As String())
        For Each key In keys
            ' Each key gets its own numbered subkey, numbered by Count before the add as 0, 1 and
            ' so on. The path is recorded before the key is created, so cleanup finds it.
            mKeys.Add("SOFTWARE\Dravora Soft\Test " & mKeys.Count)
            Using k = Microsoft.Win32.Registry.LocalMachine.CreateSubKey(mKeys.Last())
                k.SetValue("Key", key)
            End Using
        Next
    End Sub

    Function Sql(text As String) As String
        ' -N -B make the client print rows without headers and with tab-separated columns, which
        ' is the form the assertions compare against.
        Dim p = Process.Start(New ProcessStartInfo("mariadb", "-N -B gemwin_gemwin") With {.RedirectStandardInput = True, .RedirectStandardOutput = True, .UseShellExecute = False})
        p.StandardInput.Write(text)
        ' Closing stdin ends the input, so the client runs the statements and exits.
        p.StandardInput.Close()
        ' Output is read to the end before WaitForExit, so a full pipe cannot block the client.
        Dim out = p.StandardOutput.ReadToEnd()
        p.WaitForExit()
        Return out.Trim()
    End Function

    ' Empties the database, runs the given SQL on it and lays the installed programs beside the exe.
    Sub Reset(Optional rows As String = "")
        ' Every test starts from the same four version rows, one of them marked not available,
        ' before the caller's rows are added.
        Sql("delete from empreses; delete from llicencies; delete from actualitzacions; delete from versions;" &
            "insert into versions (VerPrograma, VerVersio, VerZip, VerDisponible) values ('GemWin','02.00.00','GemWin_2.zip',1),('GemWin','03.00.00','GemWin_3.zip',0),('GemCar','2.0.0.0','GemCar_2.zip',1),('SII','5.0.0.0','Sii_5.zip',1);" & rows)
        For Each name In {"GemWinNet.exe", "GemCar.exe"}
            File.Copy(Program("1.5.0.0"), Path.Combine(Here, name), True)
        Next
    End Sub

    ' A real .NET program carrying the given version, as the updated programs are.
    Function Program(version As String) As String
        Dim exe = Path.Combine(Path.GetTempPath(), "gwnetupd-prog-" & version & ".exe")
        ' Each version is compiled once and reused from the temp folder, so the byte comparisons
        ' in the update tests see the same file every time.
        If Not File.Exists(exe) Then
            Dim r = New Microsoft.CSharp.CSharpCodeProvider().CompileAssemblyFromSource(New CodeDom.Compiler.CompilerParameters() With {.OutputAssembly = exe, .GenerateExecutable = True},
                "[assembly:System.Reflection.AssemblyFileVersion(""" & version & """)] class P { static void Main() {} }")
            Assert.Empty(r.Errors)
        End If
        Return exe
    End Function

    Function Start(Optional company As String = "ACME", Optional lang As String = "CA", Optional netKey As String = "NETKEY") As frmGWnetUpdMain
        ' Settings are written before the form is created, so the form reads them as it loads.
        SaveSetting("GWnetUpd", "Settings", "ServidorMySql", "127.0.0.1")
        SaveSetting("GWnetUpd", "Settings", "ServidorActualitzacions", "http://127.0.0.1:8765")
        SaveSetting("GemWin", "Settings", "LlicEmpresa", company)
        SaveSetting("GemWin", "Settings", "LlicUsuari", "PERE")
        SaveSetting("GemWinNet", "Settings", "IdiomaInicial", lang)
        SaveSetting("GemWinNet", "Settings", "ClauProducte", netKey)
        Dim f As New frmGWnetUpdMain
        f.Show()
        ' Start returns only after the form has set its private mWinIdent, within Pump's 15-second
        ' limit.
        Pump(Function() Field(f, "mWinIdent") IsNot Nothing)
        Return f
    End Function

    ''' <summary>
    ''' Runs the message loop every 20 ms until done is true or 15 s pass, then fails the test if
    ''' done is still false.
    ''' </summary>
    Sub Pump(done As Func(Of Boolean))
        Dim sw = Stopwatch.StartNew()
        While Not done() AndAlso sw.ElapsedMilliseconds < 15000
            Application.DoEvents()
            Thread.Sleep(20)
        End While
        Assert.True(done(), "the window did not get there")
    End Sub

    Function Field(o As Object, name As String) As Object
        Return o.GetType().GetField(name, Flags).GetValue(o)
    End Function

    Sub SetField(o As Object, name As String, value As Object)
        o.GetType().GetField(name, Flags).SetValue(o, value)
    End Sub

    Function Run(o As Object, name As String, ParamArray args As Object()) As Object
        Return o.GetType().GetMethod(name, Flags).Invoke(o, args)
    End Function

    ' Serves Www over HTTP on 127.0.0.1, as the update server does.
    Sub Serve()
        ' The folder is created on every call, even when the server is already running.
        Directory.CreateDirectory(Path.Combine(Www, "GW_Update"))
        If mServer IsNot Nothing Then Return
        mServer = Process.Start(New ProcessStartInfo("python3", "-m http.server 8765 --bind 127.0.0.1 --directory " & Www) With {.UseShellExecute = False, .RedirectStandardError = True})
        AddHandler AppDomain.CurrentDomain.ProcessExit, Sub() mServer.Kill()
        ' Waits until a TCP connection to port 8765 succeeds, so callers do not race the server's
        ' start.
        Pump(Function()
                 Try
                     Using c As New Net.Sockets.TcpClient("127.0.0.1", 8765)
                         Return True
                     End Using
                 Catch ex As Exception
                     Return False
                 End Try
             End Function)
    End Sub
End Module
