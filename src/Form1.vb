Public Class Form1
    ''' <summary>
    ''' Paths of the daily weather CSV and of the station file, and the station name that starts
    ''' the report names; Module1.Main reads all three.
    ''' </summary>
    Public outfile_climagen, infile_climagen2, selected_station As String
    ''' <summary>
    ''' Report headings that write_csv writes; only 36 to 41 are used.
    ''' </summary>
    Public headings(41) As String

    Public Sub New()
        InitializeComponent()
        headings(36) = "Tmin <= 0 °C,,,,Tmin <= -2 °C,,,,Tmin <= -4 °C,,,"
        headings(37) = "First frost,,Last frost,,First frost,,Last frost,,First frost,,Last frost,"
        headings(38) = "Date,%,Date,%,Date,%,Date,%,Date,%,Date,%"
        headings(39) = "Chance (%) that Tmin falls to each value within 10, 20 and 30 seasons"
        headings(40) = "Weekly rain (mm) at the 10 % to 90 % levels"
        headings(41) = "First and last frost dates with their probabilities (%)"
    End Sub

    Private Sub browse_Click(sender As Object, e As EventArgs) Handles weather_bt.Click, station_bt.Click
        If OpenFileDialog1.ShowDialog() = DialogResult.OK Then
            If sender Is weather_bt Then weather_tb.Text = OpenFileDialog1.FileName Else station_tb.Text = OpenFileDialog1.FileName
        End If
    End Sub

    Private Sub run_bt_Click(sender As Object, e As EventArgs) Handles run_bt.Click
        If weather_tb.Text = "" Then
            status_lb.Text = "Choose the weather file first."
        ElseIf station_tb.Text = "" Then
            status_lb.Text = "Choose the station file first."
        Else
            outfile_climagen = weather_tb.Text
            infile_climagen2 = station_tb.Text
            selected_station = name_tb.Text
            Module1.Main()
            status_lb.Text = "Reports written to " & CurDir()
        End If
    End Sub
End Class
