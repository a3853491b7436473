Namespace Global

    ''' <summary>
    ''' Display and profile helpers for Form1. Each opens what it needs through RALROTEC and closes
    ''' it again. Displays are given by their 1-based ID, as in "\\.\DISPLAY1".
    ''' </summary>
    Public Module CMFunctions

        <System.Runtime.CompilerServices.Extension()>
        Public Sub Enable(ByVal B As Button)
            B.Enabled = True
        End Sub

        <System.Runtime.CompilerServices.Extension()>
        Public Sub Disable(ByVal B As Button)
            B.Enabled = False
        End Sub

        ''' <summary>
        ''' With DefaultProfile True, the first profile listed for the display; otherwise the
        ''' profile in use. "" where the display has no DC or no profile.
        ''' </summary>
        Public Function GetProfileName(ByVal DisplayID As Integer, ByVal DefaultProfile As Boolean) As String
            Dim DC As IntPtr = CreateDisplayDC(DisplayID)
            If DC.Equals(IntPtr.Zero) Then Return ""
            GetProfileName = ""
            If DefaultProfile Then
                Dim Names As List(Of String) = ListICMProfiles(DC)
                If Names.Count > 0 Then GetProfileName = Names(0)
            Else
                GetProfileName = GetICMProfile(DC)
            End If
            DeleteDC(DC)
        End Function

        ''' <summary>
        ''' The profile's vcgt table. A name that does not open, or a profile without a vcgt
        ''' element, gives a Ramp with no tables.
        ''' </summary>
        Public Function GetVCGTFromProfile(ByVal ProfileName As String) As Ramp
            Dim hProf As hProfile = OpenColorProfile(ProfileName, True)
            If hProf.h.Equals(IntPtr.Zero) Then Return New Ramp
            Dim Tag As New ProfileTag, vcgt As New vcgtTag, Found As Boolean
            Tag.TagS = "vcgt"
            Dim Lth As Integer = Runtime.InteropServices.Marshal.SizeOf(GetType(vcgtTag))
            Found = GetColorProfileElement(hProf, Tag, 0, Lth, vcgt, False)
            CloseColorProfile(hProf)
            If Not Found Then Return New Ramp
            Return vcgt.RGB16Ramp
        End Function

        ''' <summary>
        ''' True for a Ramp with no tables and for one whose entries are all 0, which is what
        ''' RGB16Ramp gives for a tag it cannot read as a table.
        ''' </summary>
        Public Function RampIsEmpty(ByVal R As Ramp) As Boolean
            If R.Red Is Nothing Then Return True
            For I As Integer = 0 To R.Red.Length - 1
                If R.Red(I) <> 0 OrElse R.Green(I) <> 0 OrElse R.Blue(I) <> 0 Then Return False
            Next
            Return True
        End Function

        Public Function GetDisplayGammaRamp(ByVal DisplayID As Integer) As Ramp
            Dim R As New Ramp
            R.Inflate()
            Dim DC As IntPtr = CreateDisplayDC(DisplayID)
            If DC.Equals(IntPtr.Zero) Then Return R
            GetDeviceGammaRamp(DC, R)
            DeleteDC(DC)
            Return R
        End Function

        ''' <summary>Loads R into the display. False where there is no DC or the load fails.</summary>
        Public Function SetDisplayGammaRamp(ByVal DisplayID As Integer, ByVal R As Ramp) As Boolean
            Dim DC As IntPtr = CreateDisplayDC(DisplayID)
            If DC.Equals(IntPtr.Zero) Then Return False
            SetDisplayGammaRamp = SetDeviceGammaRamp(DC, R)
            DeleteDC(DC)
        End Function

        ''' <summary>True when both ramps hold tables and all 3 x 256 entries are equal.</summary>
        Public Function CompareGammaRamps(ByVal A As Ramp, ByVal B As Ramp) As Boolean
            If A.Red Is Nothing OrElse B.Red Is Nothing Then Return False
            For I As Integer = 0 To 255
                If A.Red(I) <> B.Red(I) OrElse A.Green(I) <> B.Green(I) OrElse A.Blue(I) <> B.Blue(I) Then Return False
            Next
            Return True
        End Function

    End Module

End Namespace
