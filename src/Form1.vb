' Reports the colour-profile state of each connected screen and lets the user push the profile's
' gamma table (VCGT) to the display adaptor. The selected screen number drives DisplayScreenState,
' which reads the profiles and ramps, compares them and stores them in shared fields. The button
' handlers then reuse those fields to show, apply or reset a ramp. SetDisplayGamma re-runs
' DisplayScreenState after a successful write, so the text and button state are refreshed.
Imports System.Runtime.InteropServices
Imports CMFunctions
Imports System.Text
Imports System.Windows.Forms

Public Class Form1

    ''' <summary>
    ''' Screens are numbered from 1 in the UI, so MyScreens is indexed with the screen number minus
    ''' one.
    ''' </summary>
    Private DisplayCount As Integer = 0
    Private MyScreens() As Screen
    Private CurrentScreenID As Integer = 0
    ''' <summary>
    ''' CurrentProfile and the two ramps are refreshed by each DisplayScreenState call, and the
    ''' button handlers read them.
    ''' </summary>
    Private CurrentProfile As String = ""
    Private CurrentProfileRamp As Ramp = Nothing
    Private CurrentDisplayRamp As Ramp = Nothing

    ''' <summary>
    ''' Stays False until Load has finished configuring the spinner, so TextChanged raised during
    ''' that setup is ignored.
    ''' </summary>
    Private Initialised As Boolean = False


    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        lblHelp.Text = "Select each display ID in turn." & vbNewLine & vbNewLine & "If the Gamma table is not correct, " & vbNewLine & "use the 'Set Display Gamma' button to fix it."

        ' Get array of screens
        MyScreens = Screen.AllScreens
        DisplayCount = MyScreens.Length

        ' Maximum is set before Minimum, so a screen count of 1 gives a fixed range of 1 to 1.
        nudSelectScreen.Maximum = DisplayCount
        nudSelectScreen.Minimum = 1
        nudSelectScreen.Increment = 1

        CurrentScreenID = CInt(nudSelectScreen.Value)

        ' Applying the profile ramp starts disabled, and only DisplayScreenState enables it.
        btnSetDisplayVCGT.Disable
        btnShowDisplayVCGT.Hide
        btnShowProfileVCGT.Hide
        btnSetDisplayG1.Hide

        Initialised = True

        rtbText.Text = DisplayScreenState(CInt(nudSelectScreen.Value))

    End Sub

    Private Sub nudSelectScreen_TextChanged(sender As Object, e As EventArgs) Handles nudSelectScreen.TextChanged

        ' Without this guard, the handler could build screen text before Load has set up the
        ' selector.
        If Initialised Then
            CurrentScreenID = CInt(CType(sender, NumericUpDown).Value)
            rtbText.Text = DisplayScreenState(CurrentScreenID)
        End If

    End Sub

    Private Sub btnShowDisplayVCGT_Click(sender As Object, e As EventArgs) Handles btnShowDisplayVCGT.Click

        ' Passes the ramp cached by the last DisplayScreenState call, not a fresh read.
        Dim f As New GammaRampForm("Display " & CurrentScreenID, CurrentDisplayRamp)
        f.Show

    End Sub

    Private Sub btnShowProfileVCGT_Click(sender As Object, e As EventArgs) Handles btnShowProfileVCGT.Click

        If RampIsEmpty(CurrentProfileRamp) Then
            MsgBox($"Profile '{CurrentProfile}' does not contain a Gamma table.")
            Exit Sub
        End If

        Dim f As New GammaRampForm("Profile '" & CurrentProfile & "'", CurrentProfileRamp)
        f.Show

    End Sub

    Private Sub btnSetDisplayG1_Click(sender As Object, e As EventArgs) Handles btnSetDisplayG1.Click

        ' SetGamma fills a new ramp for gamma 1.0, which is then written to the selected display.
        Dim G1Ramp As New Ramp
        SetGamma(1.0F, G1Ramp)
        SetDisplayGamma(CurrentScreenID, G1Ramp)

    End Sub

    Private Sub btnSetDisplayVCGT_Click(sender As Object, e As EventArgs) Handles btnSetDisplayVCGT.Click

        If RampIsEmpty(CurrentProfileRamp) Then
            MsgBox($"Profile '{CurrentProfile}' does not contain a Gamma table.")
            Exit Sub
        End If

        SetDisplayGamma(CurrentScreenID, CurrentProfileRamp)

    End Sub

    Private Function DisplayScreenState(DisplayID As Integer) As String

        ' Build the current state text for screen ID DisplayID
        Dim ScreenIX As Integer = DisplayID - 1
        Dim DispString As New StringBuilder
        Dim NewLine As String = vbNewLine

        ' Re-disabled on every refresh, so the button is enabled only while the current screen's
        ' ramp differs.
        btnSetDisplayVCGT.Disable

        DispString.Append($"Screen: {DisplayID}{NewLine}")
        ' DisplayID 1 maps to MyScreens(0), and so on.
        DispString.Append($"Bounds: {MyScreens(ScreenIX).Bounds.ToString()}{NewLine}")
        DispString.Append($"Device name: {MyScreens(ScreenIX).DeviceName}{NewLine}{NewLine}")

        ' GetProfileName is called with True for the default profile here, and with False for the
        ' current one below.
        DispString.Append($"Default profile: {GetProfileName(DisplayID, True)}{NewLine}") ' Default profile 

        CurrentProfile = GetProfileName(DisplayID, False)  'Current profile
        CurrentProfileRamp = GetVCGTFromProfile(CurrentProfile)
        CurrentDisplayRamp = GetDisplayGammaRamp(DisplayID)

        ' A profile without a gamma table counts as OK, and the adaptor's ramp is not compared.
        If RampIsEmpty(CurrentProfileRamp) Then
            DispString.Append($"The profile DOES NOT contain a Gamma table. OK.{NewLine}")
        Else
            If CompareGammaRamps(CurrentDisplayRamp, CurrentProfileRamp) Then
                DispString.Append($"The display adaptor CONTAINS the profile Gamma table. OK.{NewLine}")
            Else
                DispString.Append($"The display adaptor Gamma table DIFFERS from the profile's one.{NewLine}")
                btnSetDisplayVCGT.Enable()
            End If
        End If

        Return DispString.ToString


    End Function

    Private Sub SetDisplayGamma(DisplayID As Integer, GammaRamp As Ramp)

        ' On failure the cached state and text are left unchanged.
        If Not SetDisplayGammaRamp(DisplayID, GammaRamp) Then
            MsgBox($"Failed to set gamma table for display {DisplayID}")
        Else
            CurrentDisplayRamp = GammaRamp
            ' The whole state is rebuilt, which re-reads the display ramp and re-runs the
            ' comparison.
            rtbText.Text = DisplayScreenState(CurrentScreenID)
        End If

    End Sub

End Class
