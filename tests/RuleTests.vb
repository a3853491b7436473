''' <summary>The rules the jobs rest on: vcgt decoding, tags, byte order, gamma curves, CMFunctions.</summary>
Public Class RuleTests

    ''' <summary>A vcgt element as a profile stores it: big-endian header, then the entries.</summary>
    Private Shared Function Decode(Type As Byte, Channels As Byte, EntrySize As Byte, Entries As Integer()) As Ramp
        ' Type, Channels and EntrySize each fill the low byte of a big-endian field. The count
        ' field is the same for every call.
        Dim Bytes As New List(Of Byte) From {&H76, &H63, &H67, &H74, 0, 0, 0, 0, 0, 0, 0, Type, 0, Channels, 1, 0, 0, EntrySize}
        For Each E As Integer In Entries
            ' A 16-bit entry is written high byte first, and an 8-bit entry gives only its low
            ' byte.
            If EntrySize = 2 Then Bytes.Add(CByte(E >> 8))
            Bytes.Add(CByte(E And &HFF))
        Next
        ' The buffer is the size of vcgtTag, so the header plus the entries must fit inside it.
        Dim P As IntPtr = Marshal.AllocHGlobal(Marshal.SizeOf(GetType(vcgtTag)))
        Marshal.Copy(Bytes.ToArray, 0, P, Bytes.Count)
        Try
            Return Marshal.PtrToStructure(Of vcgtTag)(P).RGB16Ramp
        Finally
            ' The buffer is freed even when RGB16Ramp throws.
            Marshal.FreeHGlobal(P)
        End Try
    End Function

    <Fact>
    Public Sub VcgtTag_ThreeChannelsOf16Bits_FillRedGreenBlueInOrder()
        ' Entry N is N * 80 + &H102, so entries 0 and 1 are &H102 and &H152. Entry 256 starts
        ' Green, and entry 767 ends Blue.
        Dim Entries As Integer() = Enumerable.Range(0, 768).Select(Function(I) I * 80 + &H102).ToArray
        Dim R As Ramp = Decode(0, 3, 2, Entries)
        Assert.Equal({&H102US, &H152US}, R.Red.Take(2))
        Assert.Equal(CUShort(256 * 80 + &H102), R.Green(0))
        Assert.Equal(CUShort(767 * 80 + &H102), R.Blue(255))
    End Sub

    <Fact>
    Public Sub VcgtTag_OneChannel_IsCopiedToAllThree()
        ' There are 256 entries of N * 3, so entry 255 is 765 in every channel.
        Dim R As Ramp = Decode(0, 1, 2, Enumerable.Range(0, 256).Select(Function(I) I * 3).ToArray)
        Assert.Equal(765US, R.Red(255))
        Assert.Equal(R.Red, R.Green)
        Assert.Equal(R.Red, R.Blue)
    End Sub

    <Fact>
    Public Sub VcgtTag_8BitEntries_FillTheHighByte()
        ' An 8-bit value moves into the high byte. Entry 255 gives 255 * 256 = 65280, and Blue(1)
        ' is entry 513, whose value 1 becomes 256.
        Dim R As Ramp = Decode(0, 3, 1, Enumerable.Range(0, 768).Select(Function(I) I Mod 256).ToArray)
        Assert.Equal(65280US, R.Red(255))
        Assert.Equal(256US, R.Blue(1))
    End Sub

    <Fact>
    Public Sub VcgtTag_Formula_GivesAnEmptyRamp()
        ' Type 1 marks a formula, so the nonzero entries are ignored and the tables stay all zero.
        Dim R As Ramp = Decode(1, 3, 2, Enumerable.Range(1, 768).ToArray)
        Assert.Equal(256, R.Red.Length)
        Assert.True(CMFunctions.RampIsEmpty(R))
    End Sub

    <Fact>
    Public Sub ProfileTag_ShortNameIsPaddedWithSpaces()
        Dim T As New ProfileTag
        ' TagI holds the characters with the first one in the high byte. The missing two are
        ' spaces.
        T.TagS = "AB"
        Assert.Equal(&H41422020, T.TagI)
        Assert.Equal("AB  ", T.ToString)
    End Sub

    <Fact>
    Public Sub EndSwap_ReversesBytes_NegativeValuesIncluded()
        Assert.Equal(&H4030201, vcgtTag.EndSwap32(&H1020304))
        ' The sign bit of &H80000001 moves into the low byte and gives &H1000080. &HFF and &HFF00
        ' swap into each other, even though &HFF00S is negative.
        Assert.Equal(&H1000080, vcgtTag.EndSwap32(&H80000001))
        Assert.Equal(1S, vcgtTag.EndSwap16(&H100S))
        Assert.Equal(&HFF00S, vcgtTag.EndSwap16(&HFFS))
        Assert.Equal(&HFFS, vcgtTag.EndSwap16(&HFF00S))
    End Sub

    <Fact>
    Public Sub SetGamma_GammaOneIsLinearAndOtherGammasBend()
        Dim R As New Ramp
        ' SetGamma fills a Ramp that has no tables yet. Each assert reads a different channel, so
        ' all three are checked.
        SetGamma(1.0F, R)
        Assert.Equal({256US, 32768US, 65535US}, {R.Red(0), R.Green(127), R.Blue(255)})
        SetGamma(2.2F, R)
        Assert.Equal({1US, 14263US, 65535US}, {R.Red(0), R.Green(127), R.Blue(255)})
    End Sub

    <Fact>
    Public Sub RampIsEmpty_ForNoTablesAndForZeroes()
        Dim R As New Ramp
        ' A new Ramp has no tables, and Inflate gives zeroes. Both count as empty. The last Blue
        ' entry shows that the scan reaches the final index of every channel.
        Assert.True(CMFunctions.RampIsEmpty(R))
        R.Inflate()
        Assert.True(CMFunctions.RampIsEmpty(R))
        R.Blue(255) = 1
        Assert.False(CMFunctions.RampIsEmpty(R))
    End Sub

    <Fact>
    Public Sub CompareGammaRamps_EqualAndOneEntryApart()
        Dim A As New Ramp, B As New Ramp
        SetGamma(1.0F, A)
        SetGamma(1.0F, B)
        Assert.True(CMFunctions.CompareGammaRamps(A, B))
        B.Blue(255) -= 1US
        Assert.False(CMFunctions.CompareGammaRamps(A, B))
        ' Ramps without tables never compare equal, not even to each other.
        Assert.False(CMFunctions.CompareGammaRamps(New Ramp, New Ramp))
    End Sub

    <Fact>
    Public Sub GetVCGTFromProfile_NoTableForProfileWithoutVcgtOrUnopenedName()
        Dim Folder As String = Environment.GetEnvironmentVariable("STUB_COLOR_DIR")
        ' Whether the profile has no vcgt or the name does not open, the result is a Ramp with no
        ' tables, not zeroes.
        Assert.Null(CMFunctions.GetVCGTFromProfile(Folder & "/DISPLAY2/srgb.icc").Red)
        Assert.Null(CMFunctions.GetVCGTFromProfile(Folder & "/DISPLAY2/none.icc").Red)
    End Sub

    <Fact>
    Public Sub GetProfileName_DefaultStaysWhenCurrentChanges()
        Dim Folder As String = Environment.GetEnvironmentVariable("STUB_COLOR_DIR") & "/DISPLAY1/"
        Dim C As New Label
        Try
            Assert.True(SetICMProfile(C, Folder & "srgb.icc"))
            Assert.Equal(Folder & "srgb.icc", CMFunctions.GetProfileName(1, False))
            Assert.Equal(Folder & "calibrated.icc", CMFunctions.GetProfileName(1, True))
        Finally
            ' The current profile is put back so later tests find display 1 as they expect.
            SetICMProfile(C, Folder & "calibrated.icc")
        End Try
    End Sub

    <Fact>
    Public Sub SetDisplayGammaRamp_FalseForADisplayWithoutDC()
        Dim R As New Ramp
        SetGamma(1.0F, R)
        ' IDs are 1-based and 9 names no display here. Neither gets a DC, so False comes before
        ' any load.
        Assert.False(CMFunctions.SetDisplayGammaRamp(0, R))
        Assert.False(CMFunctions.SetDisplayGammaRamp(9, R))
    End Sub

End Class
