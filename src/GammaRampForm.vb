' Shows a gamma ramp in a text view and can save it as a CSV file. The constructor keeps the title
' and ramp for the save handler and lists the ramp at once.
Imports System.Windows.Forms

Public Class GammaRampForm

    Private Title As String = ""
    ''' <summary>
    ''' Replaced by the ramp passed to the constructor; the save handler reads it.
    ''' </summary>
    Private ThisRamp As New Ramp

    Public Sub New(Title As String, R As Ramp)

        InitializeComponent()
        Me.Title = Title
        ThisRamp = R

        Me.Text = $"Gamma Ramp - {Title}"
        rtbText.Text = $"Gamma Ramp - {Title}{vbNewLine}{vbNewLine}"

        ShowRamp(R)

    End Sub

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click

        Dim sfd As New SaveFileDialog

        sfd.DefaultExt = ".csv"
        sfd.Title = "Choose filename for saved VCGT table"

        ' The suggested file name repeats the window title, for example "Gamma Ramp - Display
        ' 2.csv".
        sfd.FileName = $"Gamma Ramp - {Title}.csv"
        sfd.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)

        If sfd.ShowDialog() = DialogResult.OK Then

            Dim fStream = My.Computer.FileSystem.OpenTextFileWriter(sfd.FileName, False)
            fStream.WriteLine($"Gamma Ramp - {Title}")
            fStream.WriteLine()
            ' Each data row is the index followed by the red, green and blue values. The row count
            ' follows the length of the red channel.
            fStream.WriteLine("IX,Red,Green,Blue")

            For i = 0 To ThisRamp.Red.Count - 1
                fStream.WriteLine($"{i},{ThisRamp.Red(i)},{ThisRamp.Green(i)},{ThisRamp.Blue(i)}")
            Next
            fStream.Close()
            fStream = Nothing
        End If

        sfd = Nothing

    End Sub

    Private Sub ShowRamp(R As Ramp)

        For i = 0 To R.Red.Count - 1
            ' The index is right-aligned in 5 characters and each value is left-aligned in 6. For
            ' example, index 3 with red 771 starts "    3    R: 771   ".
            rtbText.AppendText($"{i,5}    R: {R.Red(i),-6}  G: {R.Green(i),-6}  B: {R.Blue(i),-6}{vbNewLine}")
        Next

        rtbText.AppendText($"{vbNewLine}{vbNewLine}{vbNewLine}{vbNewLine}")

    End Sub

End Class
