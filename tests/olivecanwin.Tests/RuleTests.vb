''' <summary>
''' Calls Module1's helpers directly, each writing its result through ByRef arguments or the passed
''' array, and checks them with hand-worked values; the last test runs a whole report through Form1
''' with a southern latitude and reads one frost line.
''' </summary>
Public Class RuleTests
    <Fact>
    Sub Normal_01_is_the_standard_normal_cdf_on_both_sides()
        Dim p As Single
        Module1.normal_01(0, p)
        ' Values agree to four decimals, and the pair at 1 and -1 sums to 1.
        Assert.Equal(0.5, p, 4)
        Module1.normal_01(1, p)
        Assert.Equal(0.8413, p, 4)
        Module1.normal_01(-1, p)
        Assert.Equal(0.1587, p, 4)
    End Sub

    <Fact>
    Sub Diames_turns_a_day_of_year_into_day_and_month()
        Dim dia, mes As Integer
        ' Day 60 of a non-leap year is 1 March; day 0 still maps to 1 January.
        Module1.diames(60, dia, mes)
        Assert.Equal({1, 3}, {dia, mes})
        Module1.diames(0, dia, mes)
        Assert.Equal({1, 1}, {dia, mes})
        Module1.diames(365, dia, mes)
        Assert.Equal({31, 12}, {dia, mes})
    End Sub

    <Fact>
    Sub Selectionsort_sorts_only_the_given_range_in_place()
        Dim list As Single() = {9, 5, 3, 1, 0}
        ' Indices 1 to 3 hold 5, 3, 1 and become 1, 3, 5, while 9 and 0 outside stay put, so both
        ' bounds are inclusive.
        Module1.Selectionsort(list, 1, 3)
        Assert.Equal(New Single() {9, 1, 3, 5, 0}, list)
    End Sub

    ' July frosts of 2001 and 2002. From day 55 (south) they fall on season days 128, 138 (first)
    ' and 148, 158 (last): class 1 at 124 = day 178, 27 June, and at 144 = day 198, 17 July.
    <Fact>
    Sub Southern_seasons_start_at_day_55()
        Dim frosts As New Dictionary(Of Date, Single) From {
            {#7/1/2001#, -5}, {#7/21/2001#, -1}, {#7/11/2002#, -3}, {#7/31/2002#, -1}}
        Dim folder = Station.NewFolder()
        Dim weather = Station.WriteRecord(folder, frosts, "dd/MM/yyyy")
        ' The negative latitude is what selects the southern season start.
        Station.Run(folder, weather, "-33", False)
        Assert.StartsWith("06/27/2000, 4,07/17/2000, 96,", File.ReadAllLines(Path.Combine(folder, "ABCD_frostout.csv"))(5))
    End Sub
End Class
