Imports System.Globalization

' Module1 keeps its results in module fields and writes to the current folder.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Writes a small station record and runs the analysis through Form1's Run button.
''' </summary>
Module Station
    ''' <summary>
    ''' Three whole years, 2001 to 2003 (none leap). Every day has srad 35 MJ/m2, wind 0 and
    ''' dewpoint -2 °C; tmax/tmin are 20/10, 22/12 and 24/14 °C and rain 3, 1 and 2 mm by year.
    ''' Days 358 to 364 of 2003, past the last season, have tmin -25 °C. The frost days replace
    ''' tmin. Returns the file's path, named ABCD... for the DSSAT file.
    ''' </summary>
    Function WriteRecord(folder As String, frosts As Dictionary(Of Date, Single), format As String) As String
        Dim path = IO.Path.Combine(folder, "ABCD_daily.csv")
        Using sw As New StreamWriter(path)
            sw.Write("date,srad,tmax,tmin,rain,wind,dewp" & vbLf)
            Dim d As New Date(2001, 1, 1)
            Do While d.Year < 2004
                Dim tmax = 20 + 2 * (d.Year - 2001)
                Dim tmin As Single = If(d.Year = 2003 AndAlso d.DayOfYear >= 358 AndAlso d.DayOfYear <= 364, -25, tmax - 10)
                If frosts.ContainsKey(d) Then tmin = frosts(d)
                Dim rain = {3, 1, 2}(d.Year - 2001)
                sw.Write(String.Format(CultureInfo.InvariantCulture, "{0},35,{1},{2},{3},0,-2" & vbLf, d.ToString(format, CultureInfo.InvariantCulture), tmax, tmin, rain))
                d = d.AddDays(1)
            Loop
        End Using
        Return path
    End Function

    Function NewFolder() As String
        Dim folder = IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())
        Directory.CreateDirectory(folder)
        Return folder
    End Function

    ''' <summary>
    ''' Fills Form1's default instance, as the program starts it, and clicks Run in the folder;
    ''' returns the status line.
    ''' </summary>
    Function Run(folder As String, weather As String, latitude As String, usDates As Boolean) As String
        File.WriteAllText(IO.Path.Combine(folder, "station.csv"), "latitude,longitude,altitude" & vbLf & latitude & ",-3.7,0" & vbLf)
        Threading.Thread.CurrentThread.CurrentCulture = CultureInfo.InvariantCulture
        Environment.CurrentDirectory = folder
        Dim f = olivecan_win.My.MyProject.Forms.Form1
        f.Show()
        Try
            f.weather_tb.Text = weather
            f.station_tb.Text = IO.Path.Combine(folder, "station.csv")
            f.name_tb.Text = "ABCD"
            f.date_format_us_cb.Checked = usDates
            f.run_bt.PerformClick()
            Return f.status_lb.Text
        Finally
            f.Close()
        End Try
    End Function

    ''' <summary>
    ''' Frosts that give the northern seasons (from day 235) two frosted seasons: the first frost
    ''' on season days 101 and 121, the last at 0 °C on 141 and 161.
    ''' </summary>
    Function NorthFrosts() As Dictionary(Of Date, Single)
        Return New Dictionary(Of Date, Single) From {
            {#12/1/2001#, -5}, {#1/10/2002#, -1}, {#12/21/2002#, -3}, {#1/30/2003#, -1}}
    End Function
End Module
