Imports System.IO
Imports System.Net
Imports WelraTix

' CV decoder descriptions: the imports from the JMRI decoder index and from the download folder,
' with the addresses the code names reached through http_proxy at a local server that serves
' CVSetData/<url path>; and a CV value 0 kept over the layout's Save and Load.
<TestFixture>
Public Class CVSetTests

    Private Shared ReadOnly DataDir As String = Path.Combine(TestContext.CurrentContext.TestDirectory, "..", "..", "WelraTix", "CVSetData")

    <Test>
    Public Sub Imports_JmriAndDownloadFolder_ThroughHttpProxy()
        Dim server As New HttpListener
        server.Prefixes.Add("http://*:18022/")
        server.Start()
        Dim serve As New Threading.Thread(
            Sub()
                Try
                    Do
                        Dim c = server.GetContext()
                        Dim b = File.ReadAllBytes(DataDir & c.Request.Url.AbsolutePath)
                        ' No connection left open: under Mono it would keep the test domain from unloading.
                        c.Response.KeepAlive = False
                        c.Response.OutputStream.Write(b, 0, b.Length)
                        c.Response.Close()
                    Loop
                Catch ex As Exception ' the listener closed at the test's end
                End Try
            End Sub) With {.IsBackground = True}
        serve.Start()
        Dim proxy = WebRequest.DefaultWebProxy
        Environment.SetEnvironmentVariable("http_proxy", "http://127.0.0.1:18022")
        WebRequest.DefaultWebProxy = WebRequest.GetSystemWebProxy()
        Try
            Dim families = CVSet.WWW_JMRI_ImportList()
            Assert.That(families.Select(Function(f) f.Name), [Is].EqualTo({"Tams - LD-G", "Zimo - MX"}))
            Dim jmri = CVSet.WWW_JMRI_Import(families(0))
            Assert.That(jmri.Nazwa, [Is].EqualTo("Tams - LD-G"))
            Assert.That(jmri.Grupy(0).CVs.Select(Function(cv) cv.ToString), [Is].EqualTo({"1: Short Address", "29: CV29 - flags (Direction...)"}))
            StringAssert.Contains("Bit(s): 1(0)  - Direction" & vbNewLine & "0 - Normal" & vbNewLine & "1 - Reversed", jmri.FindCV(29).Opis)
            StringAssert.Contains("Bit(s): 6(5)  - Address" & vbNewLine & "0 - Short" & vbNewLine & "1 - Long", jmri.FindCV(29).Opis)

            Dim files = CVSet.WWW_Velvator_ImportList()
            Assert.That(files.Select(Function(f) f.Name), [Is].EqualTo({"Small loco", "Prolok loco"}))
            Assert.That(CVSet.WWW_Velvator_Import(files(0)).FindCV(2).Values.Count, [Is].EqualTo(2))
            Assert.That(CVSet.WWW_Velvator_Import(files(1)).FindCV(29).Name, [Is].EqualTo("Config"))
        Finally
            WebRequest.DefaultWebProxy = proxy
            Environment.SetEnvironmentVariable("http_proxy", Nothing)
            server.Close()
        End Try
    End Sub

    <Test>
    Public Sub Save_Load_KeepsValueZero()
        Dim dir = Path.Combine(Path.GetTempPath(), "CVSetTests_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Try
            Dim e As New DccEngine()
            e.Init(New NoLog, True)
            e.CVSets.Add(CVSet.XMLLoad(Path.Combine(DataDir, "CVSets", "Small.xml")))
            e.CVSets.AddNew()
            Dim file = Path.Combine(dir, "layout.plansza")
            e.Save(file)

            Dim e2 = DccEngine.Load(file)
            Assert.That(e2.CVSets.Count, [Is].EqualTo(2))
            Assert.That(e2.CVSets(0).FindCV(2).Values.Select(Function(v) v.ToString), [Is].EqualTo({"0 - use default", "1 - lowest"}))
        Finally
            Directory.Delete(dir, True)
        End Try
    End Sub

    ' CV numbers are unique in the whole set, so a new CV in a second group takes the next one.
    <Test>
    Public Sub AddNew_CVInSecondGroup_TakesTheSetsNextNumber()
        Dim s As New CVSet()
        s.Grupy.AddNew().CVs.AddNew()
        Assert.That(s.Grupy.AddNew().CVs.AddNew().Numer, [Is].EqualTo(2))
    End Sub

End Class
