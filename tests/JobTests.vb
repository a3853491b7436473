<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' One test a job of the main window, run as the program joins it: Form1 shown and its buttons
''' clicked. Display 1 of the stand-in starts each test with a linear table, which differs from
''' the table in its first profile, stubs/color/DISPLAY1/calibrated.icc.
''' </summary>
Public Class JobTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new JobTests for each test and disposes it afterwards, so every test gets its
    ''' own Form1 and the display state that the constructor sets.
    ''' </summary>
    Private ReadOnly F As Form1

    ''' <summary>
    ''' The display table is loaded before Form1 is created, so Form1 reads it on startup. The
    ''' Assert stops a test from running on an unknown table.
    ''' </summary>
    Public Sub New()
        Dim Linear As New Ramp
        Linear.Inflate()
        For I As Integer = 0 To 255
            ' I * 257 spreads 0..255 over the full 16-bit range: 0 gives 0, 128 gives 32896, and
            ' 255 gives 65535.
            Linear.Red(I) = CUShort(I * 257) : Linear.Green(I) = Linear.Red(I) : Linear.Blue(I) = Linear.Red(I)
        Next
        Assert.True(CMFunctions.SetDisplayGammaRamp(1, Linear))
        F = New Form1
        F.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' ToList takes a copy because closing a form removes it from OpenForms during the loop.
        ' GammaRampForms are closed along with Form1.
        For Each Other As Form In Application.OpenForms.Cast(Of Form).ToList
            Other.Close()
        Next
    End Sub

    Private Shared ReadOnly Property ProfileFile As String
        Get
            ' The path is built the same way Form1 shows the default profile, with forward
            ' slashes.
            Return Environment.GetEnvironmentVariable("STUB_COLOR_DIR") & "/DISPLAY1/calibrated.icc"
        End Get
    End Property

    Private Function Click(B As Button) As GammaRampForm
        ' PerformClick raises Click only when the button can be selected, so a hidden button is
        ' shown first. The newest GammaRampForm is returned, or Nothing if the click opened none.
        B.Visible = True
        B.PerformClick()
        Return Application.OpenForms.OfType(Of GammaRampForm).LastOrDefault
    End Function

    Private Shared Function Rows(G As GammaRampForm) As String()
        ' Only table rows contain " R: ". This drops the title and header lines, so index N is
        ' entry N.
        Return G.rtbText.Lines.Where(Function(L) L.Contains(" R: ")).ToArray
    End Function

    <Fact>
    Public Sub Start_ShowsDisplayOneDiffering()
        Assert.Contains("Screen: 1" & vbNewLine, F.rtbText.Text)
        Assert.Contains("Bounds: " & Screen.AllScreens(0).Bounds.ToString, F.rtbText.Text)
        Assert.Contains("Device name: " & Screen.AllScreens(0).DeviceName, F.rtbText.Text)
        Assert.Contains("Default profile: " & ProfileFile, F.rtbText.Text)
        Assert.Contains("The display adaptor Gamma table DIFFERS from the profile's one.", F.rtbText.Text)
        Assert.True(F.btnSetDisplayVCGT.Enabled)
    End Sub

    <Fact>
    Public Sub SelectDisplay_RebuildsTextForDisplayTwo()
        ' UpButton raises ValueChanged, which makes Form1 rebuild its text. Display 2's profile
        ' has no vcgt, so the load button goes disabled.
        F.nudSelectScreen.UpButton()
        Assert.Contains("Screen: 2" & vbNewLine, F.rtbText.Text)
        Assert.Contains("The profile DOES NOT contain a Gamma table. OK.", F.rtbText.Text)
        Assert.False(F.btnSetDisplayVCGT.Enabled)
    End Sub

    <Fact>
    Public Sub SetDisplayGamma_LoadsProfileTable()
        F.btnSetDisplayVCGT.PerformClick()
        ' The check goes through CMFunctions instead of the form text, so it proves the table
        ' actually reached the display.
        Assert.True(CMFunctions.CompareGammaRamps(CMFunctions.GetDisplayGammaRamp(1), CMFunctions.GetVCGTFromProfile(ProfileFile)))
        Assert.Contains("The display adaptor CONTAINS the profile Gamma table. OK.", F.rtbText.Text)
        Assert.False(F.btnSetDisplayVCGT.Enabled)
    End Sub

    <Fact>
    Public Sub ShowDisplayVCGT_ListsDisplayTable()
        Dim G As GammaRampForm = Click(F.btnShowDisplayVCGT)
        Assert.Equal("Gamma Ramp - Display 1", G.Text)
        Assert.Equal(256, Rows(G).Length)
        ' Values are padded to the left with width -6, so the last row ends in spaces and is
        ' trimmed before comparing.
        Assert.Equal("  255    R: 65535   G: 65535   B: 65535", Rows(G)(255).TrimEnd)
    End Sub

    <Fact>
    Public Sub ShowProfileVCGT_ListsProfileTable()
        Dim G As GammaRampForm = Click(F.btnShowProfileVCGT)
        Dim P As Ramp = CMFunctions.GetVCGTFromProfile(ProfileFile)
        Assert.Equal($"Gamma Ramp - Profile '{ProfileFile}'", G.Text)
        Assert.Equal(256, Rows(G).Length)
        Assert.Equal($"  128    R: {P.Red(128),-6}  G: {P.Green(128),-6}  B: {P.Blue(128),-6}", Rows(G)(128))
    End Sub

    <Fact>
    Public Sub Save_WritesRampAsCsv()
        Dim G As GammaRampForm = Click(F.btnShowDisplayVCGT)
        Dim FileName As String = IO.Path.Combine(IO.Path.GetTempPath, "Gamma Ramp - Display 1.csv")
        IO.File.Delete(FileName)
        ' The save dialog is modal: a timer in its loop names the file and clicks Save.
        Dim T As New Timer With {.Interval = 200}
        AddHandler T.Tick, Sub()
                               T.Stop()
                               Dim D As Form = Application.OpenForms.Cast(Of Form).Single(Function(O) O.Text = "Choose filename for saved VCGT table")
                               D.Controls.OfType(Of ComboBox).Single(Function(C) C.Text.EndsWith(".csv")).Text = FileName
                               D.Controls.OfType(Of Button).Single(Function(B) B.Text = "Save").PerformClick()
                           End Sub
        T.Start()
        G.btnSave.PerformClick()
        Dim Lines As String() = IO.File.ReadAllLines(FileName)
        ' The file holds the title, a blank line and a header, then 256 rows: 259 lines in all,
        ' with entry 255 at index 258.
        Assert.Equal({"Gamma Ramp - Display 1", "", "IX,Red,Green,Blue", "0,0,0,0"}, Lines.Take(4))
        Assert.Equal(259, Lines.Length)
        Assert.Equal("255,65535,65535,65535", Lines(258))
    End Sub

    <Fact>
    Public Sub SetDisplayG1_LoadsGammaOneTable()
        Dim G1 As New Ramp
        SetGamma(1.0F, G1)
        ' Clearing the text first shows that the click itself rewrote it for screen 1.
        F.rtbText.Text = ""
        Click(F.btnSetDisplayG1)
        Assert.True(CMFunctions.CompareGammaRamps(G1, CMFunctions.GetDisplayGammaRamp(1)))
        Assert.Contains("Screen: 1" & vbNewLine, F.rtbText.Text)
    End Sub

End Class
