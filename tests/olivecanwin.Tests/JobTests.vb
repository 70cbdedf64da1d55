''' <summary>
''' One run of the northern record (Station.WriteRecord with NorthFrosts), day-first dates.
''' </summary>
Public Class NorthRun
    Public ReadOnly Folder As String = Station.NewFolder()
    Public ReadOnly Status As String

    Public Sub New()
        Status = Station.Run(Folder, Station.WriteRecord(Folder, Station.NorthFrosts(), "dd/MM/yyyy"), "40.5", False)
    End Sub

    Function Lines(report As String) As String()
        Return File.ReadAllLines(Path.Combine(Folder, report))
    End Function
End Class

Public Class JobTests
    Implements IClassFixture(Of NorthRun)
    Private ReadOnly run As NorthRun

    Public Sub New(run As NorthRun)
        Me.run = run
    End Sub

    <Fact>
    Sub Program_starts_by_showing_Form1()
        Dim f = olivecan_win.My.MyProject.Forms.Form1
        Dim shown = False
        AddHandler f.Shown, Sub()
                                shown = True
                                f.Close()
                            End Sub
        GetType(Form1).Assembly.EntryPoint.Invoke(Nothing, Nothing)
        Assert.True(shown)
    End Sub

    <Fact>
    Sub Run_names_the_folder_of_the_reports()
        Assert.Equal("Reports written to " & run.Folder, run.Status)
    End Sub

    ' 0 °C: first frosts on season days 101 and 121 (mean 111, SD 10), so the classes start at
    ' 91 by 4 and class 1 is centred on 93 = day 327, 23 November, with P = Φ(-1.8) = 4 %. Last
    ' frosts 141 and 161: class 1 at 133 = day 367, 2 January, P = 1 - Φ(-1.8) = 96 %. -2 °C:
    ' first and last both on 101 and 121. -4 °C frosts one season only: every class is 0 % with
    ' no date. So is every class when both seasons frost on day 101 alone, with no spread.
    <Fact>
    Sub Frost_report_gives_dates_and_probabilities_by_threshold()
        Dim lines = run.Lines("ABCD_frostout.csv")
        Assert.Equal(15, lines.Length)
        Assert.Equal("First and last frost dates with their probabilities (%)", lines(0))
        Dim first = lines(5).Split(","c), last = lines(14).Split(","c)
        Assert.Equal({"11/23/2000", " 4", "01/02/2001", " 96", "11/23/2000", " 4", "11/23/2000", " 96"}, first.Take(8))
        Assert.Equal({"12/29/2000", " 96", "02/07/2001", " 4", "12/29/2000", " 96", "12/29/2000", " 4"}, last.Take(8))
        Assert.Equal({"00:00:00", " 0", "00:00:00", " 0"}, first.Skip(8))
        Assert.Equal({"00:00:00", " 0", "00:00:00", " 0"}, last.Skip(8))

        Dim folder = Station.NewFolder()
        Dim sameDay As New Dictionary(Of Date, Single) From {{#12/1/2001#, -5}, {#12/1/2002#, -5}}
        Station.Run(folder, Station.WriteRecord(folder, sameDay, "dd/MM/yyyy"), "40.5", False)
        Assert.Equal(String.Join(",", Enumerable.Repeat("00:00:00, 0", 6)), File.ReadAllLines(Path.Combine(folder, "ABCD_frostout.csv"))(5))
    End Sub

    ' Season minima -5 and -3: mean -4, SD √2, so the Gumbel scale is √2/1.283 = 1.102 and the
    ' location -4 + 0.577 × 1.102 = -3.364. At -7 °C one season stays above with
    ' exp(-exp(-3.2987)) = 0.96373: 1 - 0.96373^10, ^20, ^30 = 31, 52, 67 %.
    <Fact>
    Sub Tmin_risk_report_gives_chances_for_10_20_and_30_seasons()
        Dim lines = run.Lines("ABCD_tmin_abs.csv")
        Assert.Equal(34, lines.Length)
        Assert.Equal("-30, 0, 0, 0", lines(3))
        Assert.Equal("-7, 31, 52, 67", lines(26))
        Assert.Equal(" 0, 100, 100, 100", lines(33))
    End Sub

    ' With wind 0, srad above 0.75 Ra and dewpoint -2 °C (e = 0.5396 kPa, so 0.34 - 0.14√e =
    ' 0.2372), ET0 is (0.77 × 35 - 0.2372 × BL) × Δ/(Δ + γ)/λ: 4.790, 4.936 and 5.067 mm/d for
    ' 20/10, 22/12 and 24/14 °C. Mean 4.93, SD 0.14.
    <Fact>
    Sub Et0_report_gives_weekly_mean_and_sd()
        Dim lines = run.Lines("ABCD_et0.csv")
        Assert.Equal(53, lines.Length)
        Assert.Equal(" 4, 4.93, .14", lines(1))
        Assert.StartsWith(" 361,", lines(52))
    End Sub

    ' Weekly rain 21, 7 and 14 mm sorts to 7, 14, 21; with three years the 10-30 % levels read
    ' the unused slot 0, 40-60 % the first and 70-90 % the second.
    <Fact>
    Sub Rain_report_gives_weekly_levels()
        Dim lines = run.Lines("ABCD_pre_week.csv")
        Assert.Equal(55, lines.Length)
        Assert.Equal(" 4, 0, 0, 0, 7, 7, 7, 14, 14, 14", lines(3))
    End Sub

    ' Week 1: 15, 17 and 19 °C. The last week of 2003 averages -0.5 °C and still counts: 15, 17
    ' and -0.5 give 10.5 and SD 9.58.
    <Fact>
    Sub Temperature_report_gives_weekly_mean_and_sd()
        Dim lines = run.Lines("ABCD_t_avg.csv")
        Assert.Equal(53, lines.Length)
        Assert.Equal(" 4, 17, 2", lines(1))
        Assert.Equal(" 361, 10.5, 9.58", lines(52))
    End Sub

    <Fact>
    Sub Dssat_file_is_named_by_station_first_year_and_years()
        Dim lines = run.Lines("ABCD013.WTH")
        Assert.Equal(5 + 365 * 3, lines.Length)
        Assert.Equal("  ABCD   40.500   -3.700 -99.0 -99.0 -99.0 -99.0 -99.0", lines(3))
        Assert.Equal("2001001  35.0  20.0  10.0   3.0  -2.0   0.0", lines(5))
        Assert.Equal("2002010  35.0  22.0  -1.0   1.0  -2.0   0.0", lines(5 + 365 + 9))
    End Sub

    <Fact>
    Sub Us_dates_are_read_with_the_box_checked()
        Dim folder = Station.NewFolder()
        Dim us = Station.WriteRecord(folder, Station.NorthFrosts(), "MM/dd/yyyy")
        Station.Run(folder, us, "40.5", True)
        Assert.Equal(run.Lines("ABCD013.WTH"), File.ReadAllLines(Path.Combine(folder, "ABCD013.WTH")))
        Assert.Equal(run.Lines("ABCD_frostout.csv"), File.ReadAllLines(Path.Combine(folder, "ABCD_frostout.csv")))

        Dim dayFirst = Station.WriteRecord(Station.NewFolder(), Station.NorthFrosts(), "dd/MM/yyyy")
        Assert.Throws(Of FormatException)(Sub() Station.Run(folder, dayFirst, "40.5", True))
    End Sub

    <Fact>
    Sub Run_with_an_empty_file_box_says_so_and_writes_nothing()
        Dim folder = Station.NewFolder()
        Assert.Equal("Choose the weather file first.", Station.Run(folder, "", "40.5", False))
        Assert.Equal({Path.Combine(folder, "station.csv")}, Directory.GetFiles(folder))
    End Sub
End Class
