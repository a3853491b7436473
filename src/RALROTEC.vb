''' <summary>
''' Methods for monitor color management systems.
''' </summary>
Public Class RALROTEC

    ''' <summary>
    ''' User defined data type for a color profile handle.
    ''' </summary>
    Public Structure hProfile
        ''' <summary>
        ''' Wraps the native profile handle so it marshals as one pointer-sized value. IntPtr.Zero
        ''' marks a handle that was never opened.
        ''' </summary>
        Public h As IntPtr
    End Structure
    ''' <summary>
    ''' These enum values are passed straight to mscms and match its native constants, so
    ''' renumbering breaks the calls.
    ''' </summary>
    Public Enum ProfileType As Integer
        Filename = 1
        MemBuffer = 2
    End Enum
    Public Enum DesiredAccess As Integer
        Read = 1
        ReadWrite = 2
    End Enum
    Public Enum ShareMode As Integer
        ShareRead = 1
        ShareWrite = 2
    End Enum
    Public Enum CreateMode As Integer
        CreateNew = 1
        CreateAlways = 2
        OpenExisting = 3
        OpenAlways = 4
        TruncateExisting = 5
    End Enum

    '''<summary>Returns color profile sequentially installed for the specified display DC (device context, handle given by Graphics.GetHdc). Calling repetitively changes system reported order.</summary>
    <System.Runtime.InteropServices.DllImport("gdi32.dll", EntryPoint:="GetICMProfileW", Charset:=Runtime.InteropServices.CharSet.Unicode)> Private Shared Function GetICMProfile(ByVal hDC As IntPtr, _
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.I4)> ByRef Lth As Int32, _
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPWStr)> ByVal Buffer As System.Text.StringBuilder) As Boolean
    End Function

    '''<summary>Enumerates installed system color profiles one at a time. Requires callback function in calling source.</summary>
    <System.Runtime.InteropServices.DllImport("gdi32.dll", Charset:=Runtime.InteropServices.CharSet.Unicode)> Private Shared Function EnumICMProfiles(ByVal hDC As IntPtr, ByVal CBHandler As EnumICMProfilesDelegate, ByVal Param As Integer) As Boolean
    End Function

    '''<summary>Open device color profile source. To use this profile in a call to SetDeviceGammaRamp, token must be close with CloseColorProfile() before calling SetDeviceGammRamp.</summary>
    <System.Runtime.InteropServices.DllImport("mscms.dll", EntryPoint:="OpenColorProfileW", Charset:=Runtime.InteropServices.CharSet.Unicode)> _
    Private Shared Function OpenColorProfile(ByRef ProfDesc As ProfileDesc, ByVal Access As DesiredAccess, ByVal Share As ShareMode, ByVal Create As CreateMode) As hProfile
    End Function

    '''<summary>Close device color profile source. Returns false on failure, true if successful.</summary>
    <System.Runtime.InteropServices.DllImport("mscms.dll", EntryPoint:="CloseColorProfile", Charset:=Runtime.InteropServices.CharSet.Unicode)> _
    Private Shared Function CloseColorProfile1(ByVal Handle As hProfile) As Boolean
    End Function
    '''<summary>Get all the available profile elements.</summary>
    <System.Runtime.InteropServices.DllImport("mscms.dll")> _
    Public Shared Function GetCountColorProfileElements(ByVal hProf As hProfile, ByRef Count As Integer) As Boolean
    End Function
    '''<summary>Get the profile element specified by the tag.</summary>
    <System.Runtime.InteropServices.DllImport("mscms.dll")> _
    Public Shared Function GetColorProfileElement(ByVal hProf As hProfile, ByVal Tag As ProfileTag, ByVal Offset As Integer, ByRef CopyLth As Integer, ByVal Buffer As IntPtr, ByRef Reference As Boolean) As Boolean
    End Function

    '''<summary>Call as for example RALROTEC.GetColorProfileElement(...,New RALROTEC.vcgtTag, ...) to retrieve vcgt as a vcgtTag user defined data type from GetColorProfileElement()</summary>
    <System.Runtime.InteropServices.DllImport("mscms.dll")> _
    Public Shared Function GetColorProfileElement(ByVal hProf As hProfile, ByVal Tag As ProfileTag, ByVal Offset As Integer, ByRef CopyLth As Integer, ByRef Buffer As vcgtTag, ByRef Reference As Boolean) As Boolean
    End Function

    <System.Runtime.InteropServices.DllImport("mscms.dll")> _
    Public Shared Function GetColorProfileElementTag(ByVal hProf As hProfile, ByVal Index As Integer, ByRef Tag As ProfileTag) As Boolean
    End Function

    <System.Runtime.InteropServices.DllImport("gdi32.dll", EntryPoint:="SetICMProfileW", Charset:=Runtime.InteropServices.CharSet.Unicode)> _
    Private Shared Function SetICMProfile(ByVal hDC As IntPtr, _
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPWStr)> ByVal Buffer As System.Text.StringBuilder) As Boolean
    End Function

    'Note, most video systems ignore the high order 8 bits of each word in the lpRamp array
    ''' <summary>Set video display color table, display data lookup table, or video lut. True/Success, False/Failure. Whichever device lpRamp corresponds to.</summary>
    <System.Runtime.InteropServices.DllImport("gdi32.dll")> Public Shared Function SetDeviceGammaRamp(ByVal hDC As IntPtr, ByRef lpRamp As Ramp) As Boolean
    End Function
    ''' <summary>Returns current video display color table, display data lookup table, or video lut. True/Success, False/Failure</summary>
    <System.Runtime.InteropServices.DllImport("gdi32.dll")> Public Shared Function GetDeviceGammaRamp(ByVal hDC As IntPtr, ByRef pRamp As Ramp) As Boolean
    End Function

    ' Copies Doc Cmt:
    '   Creates a device context (DC) for a device using the specified name.
    '   The DC is used in subsequent GDI functions to retrieve information about the device or to draw on the device.
    '
    ' Parameters:
    '   lpszDriver: null
    '   lpszDevice: pointer to a null-terminated character string that specifies the name of the device.It is recommended that this string come from the EnumDisplayDevices function.
    '   lpszOutput: null
    '   lpInitData: null
    '
    ' Return Value:
    '   Returns the handle to a DC for the specified device if successful, otherwise NULL.
    '
    <System.Runtime.InteropServices.DllImport("gdi32")> _
    Private Shared Function CreateDCA( _
          <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPStr)> ByVal lpdriver As String, _
          <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPStr)> ByVal lpdevice As String, _
          ByVal n1 As IntPtr, _
          ByVal n2 As IntPtr) As IntPtr
    End Function

    <System.Runtime.InteropServices.DllImport("gdi32")> _
    Public Shared Function DeleteDC(<System.Runtime.InteropServices.In()> ByVal hDC As IntPtr) As Boolean
    End Function


    Public Shared Function GetICMProfile(ByVal TheControl As Control) As String
        If TheControl Is Nothing Then Return ""
        Dim G As Graphics = TheControl.CreateGraphics
        GetICMProfile = GetICMProfile(G)
        G.Dispose()
    End Function
    Public Shared Function GetICMProfile(ByVal g As Graphics) As String
        If g Is Nothing Then Return ""
        Dim DC As IntPtr = g.GetHdc
        GetICMProfile = GetICMProfile(DC)
        ' The HDC is released only after the native call returns, since the Graphics cannot be
        ' drawn with while the HDC is held.
        g.ReleaseHdc(DC)
    End Function

    Public Shared Function GetICMProfile(ByVal DC As IntPtr) As String
        If DC.Equals(IntPtr.Zero) Then Return ""
        Dim Lth As Int32
        ' With no buffer, this call only reports the needed length in Lth. The second call then
        ' fills a builder of that size. Any failure yields "".
        GetICMProfile(DC, Lth, Nothing)
        Dim SB As New System.Text.StringBuilder(Lth)
        GetICMProfile = ""
        If GetICMProfile(DC, Lth, SB) Then GetICMProfile = SB.ToString
    End Function

    Public Shared Function ListICMProfiles(ByVal TheControl As Control) As List(Of String)
        If TheControl Is Nothing Then Return New List(Of String)
        Dim G As Graphics = TheControl.CreateGraphics
        ListICMProfiles = ListICMProfiles(G)
        G.Dispose()
    End Function
    Public Shared Function ListICMProfiles(ByVal g As Graphics) As List(Of String)
        If g Is Nothing Then Return New List(Of String)
        Dim DC As IntPtr = g.GetHdc
        ListICMProfiles = ListICMProfiles(DC)
        g.ReleaseHdc(DC)
    End Function

    Public Shared Function ListICMProfiles(ByVal hDC As IntPtr) As List(Of String)
        If hDC.Equals(IntPtr.Zero) Then Return New List(Of String)
        Dim G As New ProfileNameCollector      'Wrapper for delegate callback.
        ListICMProfiles = G.Collect(hDC)
    End Function

    ''' <summary>
    ''' The callback carries no state but an Integer, so the names are gathered in this instance.
    ''' Each ListICMProfiles call creates its own instance, so results are never shared between
    ''' calls.
    ''' </summary>
    Private Class ProfileNameCollector
        Private AL As New List(Of String)
        Public Function Collect(ByVal hDC As IntPtr) As List(Of String)
            AL.Clear()
            ' The native call is synchronous, so the delegate only has to live for its duration.
            ' Each installed profile name triggers one callback.
            EnumICMProfiles(hDC, AddressOf ICMProfilesCallback, 0)
            Return AL
        End Function
        ''' <summary>
        ''' LPTStr marshals as UTF-16 on Windows, matching the Unicode import of EnumICMProfiles.
        ''' </summary>
        Private Function ICMProfilesCallback(<System.Runtime.InteropServices.MarshalAs( _
            System.Runtime.InteropServices.UnmanagedType.LPTStr)> ByVal ProfileName As String, ByVal Param As Integer) As Integer
            AL.Add(ProfileName)
            ' Nonzero tells the enumeration to continue; zero would stop it after this name.
            Return 1
        End Function
    End Class


    '''<summary>Open a device color profile.</summary>
    '''<param name="ProfileName">Description of the color profile profile to open, such as, "c:\windows\system32\spool\drivers\Color\sRGB Color Space.icm"</param>
    '''<param name="pReadOnly">Read state (True=R/O) in which to open the profile.</param>
    '''<returns>Returns source profile handle to be used in subsequent operations.</returns>
    Public Shared Function OpenColorProfile(ByVal ProfileName As String, ByVal pReadOnly As Boolean) As hProfile
        OpenColorProfile = Nothing
        ' A Nothing or empty name returns a handle with h = IntPtr.Zero, which CloseColorProfile
        ' rejects.
        If ProfileName Is Nothing OrElse ProfileName.Length = 0 Then Return OpenColorProfile
        Dim Profile As New ProfileDesc
        Profile.Filename = ProfileName
        If pReadOnly Then
            Return OpenColorProfile(Profile, DesiredAccess.Read, ShareMode.ShareRead, CreateMode.OpenExisting)
        Else
            Return OpenColorProfile(Profile, DesiredAccess.ReadWrite, ShareMode.ShareWrite, CreateMode.OpenExisting)
        End If
    End Function

    '''<summary>Close a color profile.</summary>
    '''<param name="Handle">Color profile handle to be closed.</param>
    '''<returns> True/False are returned for success/failure.</returns>
    Public Shared Function CloseColorProfile(ByVal Handle As hProfile) As Boolean
        ' A zero handle returns False without calling into mscms.
        If Handle.h.Equals(IntPtr.Zero) Then Return False
        Return CloseColorProfile1(Handle)
    End Function

    ''' <summary>
    ''' Field order and types mirror the native profile descriptor (type, data pointer, byte size)
    ''' and must stay sequential.
    ''' </summary>
    Private Structure ProfileDesc
        Private Type As ProfileType
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPWStr)> _
        Private Data As String
        Private DataSize As Integer
        Public WriteOnly Property Filename() As String
            Set(ByVal value As String)
                ' A Nothing or empty name leaves Type at 0, which is not a defined ProfileType.
                If value Is Nothing OrElse value.Length = 0 Then Exit Property
                Type = ProfileType.Filename
                Data = value
                ' Byte size of the UTF-16 name plus its null terminator; an 8-character name gives
                ' 18.
                DataSize = (value.Length + 1) * 2
            End Set
        End Property
    End Structure

    Public Shared Function SetICMProfile(ByVal TheControl As Control, ByVal ProfileName As String) As Boolean
        If TheControl Is Nothing Then Return False
        Dim G As Graphics = TheControl.CreateGraphics
        SetICMProfile = SetICMProfile(G, ProfileName)
        G.Dispose()
    End Function

    Public Shared Function SetICMProfile(ByVal g As Graphics, ByVal ProfileName As String) As Boolean
        If g Is Nothing Then Return False
        Dim DC As IntPtr = g.GetHdc
        'Happens when a disabled desktop frame is control passed, e.g. AnimatedProgress Bar, returning an IntPtr.zero
        If DC.Equals(IntPtr.Zero) Then Return False
        Dim SB As New System.Text.StringBuilder(ProfileName)
        SetICMProfile = SetICMProfile(DC, SB)
        g.ReleaseHdc(DC)
    End Function

    '''<summary>Set the gamma table in a Ramp so that each device color displays the same value on a monitor with and without the Ramp.</summary>
    '''<remarks>Activate the ramp with a subsequent call to SetDeviceGammaRamp().</remarks>
    Public Shared Sub SetGamma(ByVal Gamma As Single, ByRef R As Ramp)
        R = New Ramp
        R.Inflate()
        Dim i As Integer, U As UShort

        ' All three channels get the same curve, so the ramp stays gray-neutral.
        For i = 0 To 255
            ' The (i + 1) / 256 base makes the top entry exactly full scale and the first entry
            ' nonzero. With Gamma 1, entry 127 gives 0.5 * 65535 + 0.5 = 32768. The clamp keeps
            ' the value in UShort range so Convert.ToUInt16 cannot throw.
            U = Convert.ToUInt16(Math.Min(65535.0#, Math.Max(0.0#, (Math.Pow((i + 1) / 256, Gamma) * 65535) + 0.5#)))
            R.Red(i) = U
            R.Green(i) = U
            R.Blue(i) = U
        Next
    End Sub


    '''<summary>Set the ramp (Gamma table), true/false are returned for success/failure, so don't know which end of the circuit failed.</summary>
    Public Shared Function SetDeviceGammaRamp(ByVal TheControl As Control, ByRef TheRamp As Ramp) As Boolean
        If TheControl Is Nothing Then Return False
        Dim G As Graphics = TheControl.CreateGraphics
        SetDeviceGammaRamp = SetDeviceGammaRamp(G, TheRamp)
        G.Dispose()
    End Function

    Public Shared Function SetDeviceGammaRamp(ByVal g As Graphics, ByRef TheRamp As Ramp) As Boolean
        If g Is Nothing Then Return False
        Dim DC As IntPtr = g.GetHdc
        SetDeviceGammaRamp = SetDeviceGammaRamp(DC, TheRamp)
        g.ReleaseHdc(DC)
    End Function

    '''<summary>Get ramp. True/False are returned for success/failure.</summary>
    Public Shared Function GetDeviceGammaRamp(ByVal TheControl As Control, ByRef pRamp As Ramp) As Boolean
        If TheControl Is Nothing Then Return False
        Dim G As Graphics = TheControl.CreateGraphics
        GetDeviceGammaRamp = GetDeviceGammaRamp(G, pRamp)
        G.Dispose()
    End Function

    '''<summary>Get ramp from the requested display. True/False are returned for success/failure.</summary>
    Public Shared Function GetDeviceGammaRamp(ByVal g As Graphics, ByRef pRamp As Ramp) As Boolean
        If g Is Nothing Then Return False
        Dim DC As IntPtr = g.GetHdc
        'Happens when a disabled desktop frame is control passed, e.g. AnimatedProgress Bar, returning an IntPtr.zero
        If DC.Equals(IntPtr.Zero) Then Return False
        GetDeviceGammaRamp = GetDeviceGammaRamp(DC, pRamp)
        g.ReleaseHdc(DC)
    End Function

    Public Shared Function CreateDisplayDC(ByVal DisplayID As Integer) As IntPtr
        If DisplayID < 1 Then Return Nothing
        ' DisplayID 2 gives "\\.\DISPLAY2", and IDs below 1 return IntPtr.Zero. The caller owns
        ' the returned DC and releases it with DeleteDC.
        Return CreateDCA("DISPLAY", _
            String.Format("{0}{1}", "\\.\DISPLAY", DisplayID), Nothing, Nothing)
    End Function

    Public Shared Function CreateDisplayDC(ByVal DeviceName As String) As IntPtr
        ' A Nothing name throws NullReferenceException here, and names without the display prefix
        ' return IntPtr.Zero.
        If Not DeviceName.StartsWith("\\.\DISPLAY") Then Return Nothing
        Return CreateDCA("DISPLAY", DeviceName, Nothing, Nothing)
    End Function

    Public Structure ProfileTag
        Private _Tag As Integer
        ''' <summary>
        ''' The first character comes from the high byte, so TagI &amp;H41424344 reads "ABCD".
        ''' </summary>
        Public Overrides Function ToString() As String
            Dim SB As New Text.StringBuilder(5)
            SB.Insert(0, ChrW((_Tag >> 24) And &HFF))
            SB.Insert(1, ChrW((_Tag >> 16) And &HFF))
            SB.Insert(2, ChrW((_Tag >> 8) And &HFF))
            SB.Insert(3, ChrW((_Tag) And &HFF))
            Return SB.ToString
        End Function
        Public Property TagI() As Integer
            Get
                Return _Tag
            End Get
            Set(ByVal value As Integer)
                _Tag = value
            End Set
        End Property
        Public Property TagS() As String
            Get
                Return Me.ToString
            End Get
            Set(ByVal value As String)
                _Tag = ToTag(value)
            End Set
        End Property

        ''' <summary>
        ''' Names shorter than 4 characters are padded with spaces, and only the first 4 are used,
        ''' so "AB" becomes &amp;H41422020. Asc gives the ANSI code, and the mask keeps one byte per
        ''' character.
        ''' </summary>
        Private Function ToTag(ByVal s As String) As Integer
            If s Is Nothing OrElse s.Length = 0 Then Return 0
            Dim I As Integer, SB As New System.Text.StringBuilder(s)
            If s.Length < 4 Then
                For I = s.Length To 3
                    SB.Insert(I, " "c)
                Next
            End If
            For I = 0 To 3
                ToTag <<= 8
                ToTag += Asc(SB.Chars(I)) And &HFF
            Next
        End Function

    End Structure

    ''' <summary>
    ''' Marshaled inline as three 256-word arrays in red, green, blue order, the layout
    ''' GetDeviceGammaRamp and SetDeviceGammaRamp expect. Call Inflate before passing a Ramp in,
    ''' since each array must hold exactly 256 entries.
    ''' </summary>
    Public Structure Ramp
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=256)> _
        <CLSCompliant(False)> Public Red As UShort()
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=256)> _
        <CLSCompliant(False)> Public Green As UShort()
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=256)> _
        <CLSCompliant(False)> Public Blue As UShort()
        Public Sub Inflate()
            ReDim Red(255)
            ReDim Green(255)
            ReDim Blue(255)
        End Sub
    End Structure

    Public Structure vcgtTag
        Private _Tag As Integer

        'Inspection of ColorMunki profile shows ADBE not MSFT tag as described in the schematic.
        Private _Unused32 As Integer
        Private _Unused8 As Byte
        ''' <summary>
        ''' Default sequential layout pads one byte after _Unused8, so this field reads bytes 10-11,
        ''' the low half of the big-endian 32-bit type field. The channel count then sits at byte
        ''' 12, entries at 14, entry size at 16 and data at 18. Changing any field's type or order
        ''' here shifts every later read.
        ''' </summary>
        Private _vcgtType As vcgtKind
        Private _NChannels As Int16
        Private _Entries As Int16
        Private _EntrySize As Int16
        ''' <summary>
        ''' 2048 bytes holds the largest table read here: 3 channels of 256 two-byte entries, 1536
        ''' bytes.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=256 * 8)> _
        Private _D8() As Byte

        Public ReadOnly Property Tag() As Integer
            Get
                ' Profile data is big-endian, so every multi-byte field is byte-swapped when read.
                ' The raw fields hold the unswapped bytes.
                Return EndSwap32(_Tag)
            End Get
        End Property
        Public ReadOnly Property vcgtType() As vcgtKind
            Get
                Return EndSwap16(_vcgtType)
            End Get
        End Property
        Public ReadOnly Property ChannelCount() As Int16
            Get
                Return EndSwap16(_NChannels)
            End Get
        End Property
        Public ReadOnly Property Entries() As Int16
            Get
                Return EndSwap16(_Entries)
            End Get
        End Property
        Public ReadOnly Property EntrySize() As Int16
            Get
                Return EndSwap16(_EntrySize)
            End Get
        End Property
        Public ReadOnly Property RGB16Ramp() As Ramp
            Get
                Dim R As New Ramp, Lc As Integer
                R.Inflate()
                ' A formula-type tag, or a channel count other than 1 or 3, returns an all-zero
                ' ramp rather than failing.
                If vcgtType = vcgtKind.Formula Then Return R
                ' The three channels are stored back to back as red, green, blue. A single channel
                ' is copied to all three.
                If ChannelCount = 3 Then
                    Lc = ChannelCount - 1
                    For I As Integer = 0 To Lc
                        Select Case I
                            Case 0
                                Extract16(I, R.Red)
                            Case 1
                                Extract16(I * Entries, R.Green)
                            Case 2
                                Extract16(I * Entries, R.Blue)
                        End Select
                    Next
                ElseIf ChannelCount = 1 Then     'Need to double check this in the profile spec.
                    Extract16(0, R.Red)
                    Extract16(0, R.Green)
                    Extract16(0, R.Blue)
                End If
                Return R
            End Get
        End Property
        Public Function ToString() As String
            Dim S As String = "", TotalBytes As Int16, LC As Integer, I As Integer, J As Integer
            ' Int16 holds the largest table, 3 * 256 * 2 = 1536 bytes, which prints as 96 rows of
            ' 16.
            TotalBytes = ChannelCount * Entries * EntrySize
            S &= "Tag: " & Tag & vbCrLf
            S &= "Unused32: " & _Unused32 & vbCrLf
            S &= "Unused8: " & _Unused8 & vbCrLf
            S &= "vcgtType: " & vcgtType & vbCrLf
            S &= "NChannels: " & ChannelCount & vbCrLf
            S &= "Entries: " & Entries & vbCrLf
            S &= "EntrySize: " & EntrySize & vbCrLf
            S &= "Data: " & vbCrLf
            LC = CInt(TotalBytes / 16) - 1
            For I = 0 To LC
                S &= Format(I * 16, "###0").PadLeft(4) & ": "
                For J = 0 To 15
                    S &= Format(_D8(I * 16 + J), "##0").PadLeft(3) & " "
                Next
                S &= vbCrLf
            Next
            Return S
        End Function
        ''' <summary>
        ''' Reverses all four bytes, so &amp;H01020304 becomes &amp;H04030201. The sign-extended
        ''' bits are shifted out again, so negative inputs swap correctly too.
        ''' </summary>
        Public Shared Function EndSwap32(ByVal Value As Integer) As Integer
            Dim I As Integer, B(0 To 3) As Integer
            For I = 0 To 3
                B(I) = Value And &HFF
                Value >>= 8
            Next
            For I = 0 To 3
                Value <<= 8
                Value += B(I)
            Next
            Return Value
        End Function
        ''' <summary>
        ''' The mask after the arithmetic shift drops the sign extension, so &amp;H0100 becomes
        ''' &amp;H0001 and negative values swap correctly.
        ''' </summary>
        Public Shared Function EndSwap16(ByVal Value As Int16) As Int16
            Dim Lo As Int16 = Value And &HFF
            Value >>= 8
            Value = Value And &HFF
            Lo <<= 8
            Return Value + Lo
        End Function
        <CLSCompliant(False)> _
        Public Shared Function EndSwap16U(ByVal Value As Int16) As UInt16
            Dim I As Integer
            I = EndSwap16(Value)
            If I < 0 Then I += 65536
            Return I
        End Function

        ''' <summary>
        ''' Target holds 256 entries, so a tag with more than 256 entries throws
        ''' IndexOutOfRangeException. An entry size other than 1 or 2 leaves Target zeroed.
        ''' </summary>
        Private Sub Extract16(ByVal Offset As Integer, ByVal Target As UShort())
            Dim I As Integer, Lc As Integer, J As Integer
            If EntrySize = 1 Then
                Lc = Entries - 1
                For I = 0 To Lc
                    Target(I) = Get8(Offset + I)
                Next
            ElseIf EntrySize = 2 Then
                Lc = Entries - 1
                ' Offset counts entries, not bytes, so it is doubled for 2-byte entries. With 256
                ' entries the green table starts at entry 256, which is byte 512.
                J = Offset + Offset
                For I = 0 To Lc
                    Target(I) = Get16(J)
                    J += 2
                Next
            End If
        End Sub
        Private Function Get8(ByVal Index As Integer) As UInt16
            ' An 8-bit entry is shifted into the high byte, so 255 becomes 65280, not 65535.
            Return _D8(Index) * 256
        End Function
        Private Function Get16(ByVal Index As Integer) As UInt16
            Dim H As Integer, L As Integer
            H = _D8(Index)
            L = _D8(Index + 1)
            ' Entries are big-endian, so bytes &H12, &H34 give &H1234.
            Return (H << 8) + L
        End Function
    End Structure


    Public Enum vcgtKind As Int16
        Table = 0
        Formula = 1
    End Enum
    Private Delegate Function EnumICMProfilesDelegate(<System.Runtime.InteropServices.MarshalAs( _
        System.Runtime.InteropServices.UnmanagedType.LPTStr)> _
        ByVal ProfilePath As String, ByVal Param As Integer) As Integer
End Class
