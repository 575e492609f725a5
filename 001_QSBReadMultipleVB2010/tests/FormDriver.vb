<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs Form1 as the program shows it, in a folder of its own (where Settings.xml lives), against
''' QSB-S stand-ins (stubs/device.py), and uses its controls by name as a person would.
''' </summary>
Public NotInheritable Class FormDriver
    Implements IDisposable

    Public Form As Form1
    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString)
    Public ReadOnly StandIns As New List(Of StandIn)
    Private ReadOnly mOldFolder As String = Environment.CurrentDirectory

    Public Sub New(ParamArray links() As String)
        Directory.CreateDirectory(Folder)
        Environment.CurrentDirectory = Folder
        For Each link As String In links
            StandIns.Add(New StandIn(link))
        Next
    End Sub

    Public Sub Start()
        Form = New Form1
        Form.Show()
        Assert.True(WaitFor(Function() Rows.Count = StandIns.Count))
    End Sub

    Public Function Find(Of T As Control)(name As String) As T
        Return CType(Form.Controls.Find(name, True)(0), T)
    End Function

    Public ReadOnly Property Rows As ListView.ListViewItemCollection
        Get
            Return Find(Of ListView)("lvDevices").Items
        End Get
    End Property

    Public ReadOnly Property Status As String
        Get
            Return Find(Of StatusStrip)("StatusStrip1").Items(0).Text
        End Get
    End Property

    ''' <summary>Selects a device row as a click on it does.</summary>
    Public Sub [Select](row As ListViewItem)
        row.Selected = True
        Application.DoEvents()
    End Sub

    Public Sub Click(name As String)
        Find(Of Button)(name).PerformClick()
        Application.DoEvents()
    End Sub

    ''' <summary>Pumps the form's messages until the condition holds or the time is up.</summary>
    Public Shared Function WaitFor(condition As Func(Of Boolean), Optional milliseconds As Integer = 8000) As Boolean
        Dim watch = Diagnostics.Stopwatch.StartNew
        Do Until condition()
            If watch.ElapsedMilliseconds > milliseconds Then Return False
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
        Return True
    End Function

    ''' <summary>Answers the next file dialog (Mono's) with the file name, from inside its modal loop.</summary>
    Public Shared Sub AnswerFileDialog(fileName As String)
        Dim timer As New Timer With {.Interval = 200}
        AddHandler timer.Tick,
            Sub()
                Dim dialog = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.GetType.Name = "DialogForm")
                If dialog Is Nothing Then Return
                timer.Dispose()
                For Each name In dialog.Controls.OfType(Of ComboBox).Where(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown)
                    name.Text = fileName
                Next
                dialog.Controls.OfType(Of Button).First(Function(b) b.Text = "Save").PerformClick()
            End Sub
        timer.Start()
    End Sub

    Public Sub Close()
        If Form IsNot Nothing Then Form.Close()
        Form = Nothing
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Close()
        StandIns.ForEach(Sub(s) s.Dispose())
        Environment.CurrentDirectory = mOldFolder
        Directory.Delete(Folder, True)
    End Sub

End Class

''' <summary>Runs stubs/device.py, the QSB-S stand-in, on a linked port.</summary>
Public NotInheritable Class StandIn
    Implements IDisposable

    Private ReadOnly mProcess As Process
    Public ReadOnly Link As String

    Public Sub New(link As String)
        Me.Link = link
        Dim stubs = AppDomain.CurrentDomain.BaseDirectory
        Do Until File.Exists(Path.Combine(stubs, "stubs", "device.py"))
            stubs = Path.GetDirectoryName(stubs)
        Loop
        mProcess = Process.Start(New ProcessStartInfo("python3", """" & Path.Combine(stubs, "stubs", "device.py") & """ --link " & link) With {.UseShellExecute = False, .RedirectStandardInput = True})
        FormDriver.WaitFor(Function() File.Exists(link), 5000)
    End Sub

    ''' <summary>Types a line on the stand-in's standard input (count N, turn N, inputs N).</summary>
    Public Sub Type(line As String)
        mProcess.StandardInput.WriteLine(line)
        mProcess.StandardInput.Flush()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not mProcess.HasExited Then Process.Start("kill", mProcess.Id.ToString).WaitForExit()
        mProcess.WaitForExit(5000)
    End Sub

End Class
