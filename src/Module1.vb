' Builds agroclimatic summaries for one weather station from a daily CSV record (date, solar
' radiation, tmax, tmin, rain, wind, dewpoint) and a station file holding latitude, longitude and
' altitude. Main reads the record twice: first through write_dssat_weather, which writes a
' fixed-column DSSAT .WTH file, then into the daily array, where ET0_PM_FAO (with RS_EXTRA,
' declination, es and delta) gives each day's Penman-Monteith ET0. From daily it derives weekly
' ET0 and temperature means with their SD, weekly rain deciles, first and last frost date
' distributions for three thresholds, and a Gumbel risk table for the absolute minimum
' temperature. These results live in module-level arrays that write_csv turns into five CSV files,
' so write_csv must run after Main fills them, and latitude_deg and altitude must be set before
' any ET0 call.
Imports System.IO
Imports System.Globalization
Imports System.Math

Module Module1
    ''' <summary>
    ''' Four-decimal Single value of pi shared by normal_01, RS_EXTRA and the declination series.
    ''' </summary>
    Public PI As Single = 3.1416
    ''' <summary>
    ''' Set by Main from the station file before the daily loop; ET0_PM_FAO reads altitude for air
    ''' pressure and passes latitude_deg to RS_EXTRA, so they must be loaded before any ET0 is
    ''' computed.
    ''' </summary>
    Public latitude_deg, altitude As Single
    ''' <summary>
    ''' Base path without extension; write_csv appends a suffix and ".csv" for each output file.
    ''' </summary>
    Public name_csv As String
    ''' <summary>
    ''' Indexed (threshold 1..3 for 0, -2 and -4 °C, 1 first frost or 2 last frost, class 1..10);
    ''' holds percentages that write_csv rounds.
    ''' </summary>
    Public frost_pct(3, 20, 20) As Single
    ''' <summary>
    ''' Scratch buffer for one week's rain across years, using slots 1..cont, so at most 100 years
    ''' fit.
    ''' </summary>
    Public rain_sorted(100) As Single
    ''' <summary>
    ''' Indexed (row 1..31 for tmin -30..0 °C, column 1..3 for 10, 20 and 30 seasons); holds
    ''' probabilities from 0 to 1.
    ''' </summary>
    Public zrisk(31, 3) As Single
    ''' <summary>
    ''' Day of year of the fourth day of each week, used as the row label in the weekly CSV files.
    ''' </summary>
    Public zdoy(55) As Single
    Public et0_med(52) As Single
    Public sd_et0(52) As Single
    ''' <summary>
    ''' Indexed (week 1..52, decile level 1..9 for 10 % to 90 %).
    ''' </summary>
    Public pre_week(52, 10) As Single
    Public tem_med(52) As Single
    Public sd_tem(52) As Single
    ''' <summary>
    ''' Class-centre dates with the same indices as frost_pct; their year is a fixed carrier of 2000
    ''' or 2001 and only month and day matter.
    ''' </summary>
    Public fecha(3, 2, 20) As Date
    ''' <summary>
    ''' Days per month with index 0 as padding so months run 1..12; February always has 28 days, so
    ''' these tables never reach a day 366.
    ''' </summary>
    Public ndm As Integer() = {0, 31, 28, 31, 30, 31, 30, 31, 31, 30, 31, 30, 31}
    ''' <summary>
    ''' Runs the whole pipeline; it needs Form1 to provide the input CSV, station file, date-format
    ''' checkbox and station name, and expects data columns 1 to 6 to be solar radiation, tmax,
    ''' tmin, rain, wind and dewpoint.
    ''' </summary>
    Sub Main()

        Dim doy, tmn, tmx, wind, vapour_pressure, rs_, eto, et0_sum, tem_sum, rain_sum As Single
        ' Indexed (year offset 1..90, day of year 1..366, data slot); slots not written stay 0,
        ' which later code reads as missing ET0.
        Dim daily(90, 366, 20) As Single
        ' Slots 1..10 of daily re-ordered by season day, starting at dlf.
        Dim daily_season(90, 366, 10) As Single
        ' Season position (1..366) of the first and last frost per season, 0 when none.
        Dim first_frost(90) As Single
        Dim last_frost(90) As Single
        Dim mean_first, mean_last, sd_first, sd_last As Single
        ' Mean daily ET0 per (year offset, week); stays 0 for weeks with no positive-ET0 day.
        Dim et0_week(90, 52) As Single
        Dim promedio(52) As Single
        Dim desviacion(52) As Single
        Dim n_first, n_last As Single
        ' Percentages per (1 first or 2 last frost, class 1..10) for the threshold being
        ' processed.
        Dim class_pct(2, 10) As Single
        Dim class_doy(2, 10) As Single
        Dim mean_day, sd_day, mean_first_doy, mean_last_doy, mean_tmin, sd_tmin As Single
        Dim gumbel_scale, gumbel_location As Single
        Dim class_day(2, 10) As Single
        ' Lower and upper tmin bounds per threshold index zq, used by the frost scans.
        Dim tlim_min(3) As Single
        Dim tlim_max(3) As Single
        Dim sum_first, sum_last, sum_first2, sum_last2, li, inc, cdf, p_frost, sum_tmin, sum_tmin2 As Single
        ' Lowest tmin per season index, compared against 0 from the start.
        Dim tmin_season(100) As Single
        Dim work_dir, file_in, linea, file_station As String
        Dim last_year, first_year, zo, long_lines, dlf, days_year, zj, zdd, dlf1, zq, z As Integer
        Dim class_month(2, 10) As Integer
        Dim class_year(2, 10) As Integer
        Dim cont, zb1, nclases, centre_doy, zmm, p, n_days As Integer
        Dim cont_et0(52) As Integer
        Dim nrisk As Integer
        Dim cont_tem(52) As Integer
        Dim yr1, yr2 As Integer
        Dim zm As Integer
        Dim rain_week(90, 52) As Single
        Dim rain_month(90, 12) As Single
        Dim promedio_tem(52) As Single
        Dim desviacion_tem(52) As Single
        Dim tem_week(100, 52) As Single
        Dim longi As Single
        Dim record_date As Date
        Dim weather_dssat, name_loc As String

        ' Captured before any file work; all CSV outputs go under this folder.
        work_dir = CurDir()
        file_in = My.Forms.Form1.outfile_climagen
        file_station = My.Forms.Form1.infile_climagen2


        tlim_min(1) = -90 : tlim_max(1) = 0
        tlim_min(2) = -90 : tlim_max(2) = -2
        tlim_min(3) = -90 : tlim_max(3) = -4


        ' The full text is read only to find the first and last dates; lines_(0) is the header.
        ' Taking lines_(long_lines - 1) as the last record expects the file to end with a newline.
        ' Example: header, 3 records and a trailing newline split into 5 elements, so long_lines
        ' is 4 and lines_(3) is the last record.
        Dim weather_text = File.ReadAllText(file_in)
        Dim lines_ = weather_text.Split(New String() {Environment.NewLine}, StringSplitOptions.None)

        long_lines = lines_.Length - 1
        linea = lines_(1)
        Dim first_fields() As String = linea.Split(",")
        linea = lines_((long_lines - 1))
        Dim last_fields() As String = linea.Split(",")

        Dim last_date, first_date As Date

        ' The same checkbox picks month-first or day-first dates here, in the daily loop and in
        ' write_dssat_weather, so all three read dates alike.
        If My.Forms.Form1.date_format_us_cb.Checked = True Then
            last_date = Date.ParseExact(last_fields(0), "MM/dd/yyyy", CultureInfo.InvariantCulture)
            first_date = Date.ParseExact(first_fields(0), "MM/dd/yyyy", CultureInfo.InvariantCulture)
        Else
            last_date = Date.ParseExact(last_fields(0), "dd/MM/yyyy", CultureInfo.InvariantCulture)
            first_date = Date.ParseExact(first_fields(0), "dd/MM/yyyy", CultureInfo.InvariantCulture)

        End If

        first_year = first_date.Year
        last_year = last_date.Year
        ' Number of calendar years spanned, counting both ends; 1985 to 2014 gives 30.
        cont = last_year - first_year + 1

        ' The first line of the station file is a header; latitude, longitude and altitude are the
        ' first three fields of the second line.
        Using strd As New StreamReader(file_station)
            linea = strd.ReadLine()
            linea = strd.ReadLine()
            Dim station_fields() As String = linea.Split(",")
            latitude_deg = Val(station_fields(0))
            longi = Val(station_fields(1))
            altitude = Val(station_fields(2))
        End Using

        Dim year_2d As String
        Dim n_years As String
        ' Str puts a leading space before a positive number, so " 1985" yields "85" at
        ' Substring(3, 2). Example: file name starting "ABCD", 1985 and 30 years give
        ' ABCD8530.WTH; the file name must have at least four characters.
        year_2d = Trim(Str(first_year).Substring(3, 2))
        n_years = Trim(Str(cont))

        Dim file_name As String = GetFileName(file_in)
        name_loc = file_name.Substring(0, 4)

        weather_dssat = name_loc & year_2d & n_years & ".WTH"

        ' The .WTH name carries no folder, so the file lands in the current directory.
        write_dssat_weather(name_loc, file_in, weather_dssat, latitude_deg, longi)

        ' Second pass over the same CSV; the first ReadLine drops the header and the second
        ' fetches the first record.
        Using sr As New StreamReader(file_in)
            linea = sr.ReadLine()
            linea = sr.ReadLine()

            Do While Not linea Is Nothing
                Dim fields() As String = linea.Split(",")
                long_lines = long_lines + 1


                If My.Forms.Form1.date_format_us_cb.Checked = True Then
                    record_date = Date.ParseExact(fields(0), "MM/dd/yyyy", CultureInfo.InvariantCulture)
                Else
                    record_date = Date.ParseExact(fields(0), "dd/MM/yyyy", CultureInfo.InvariantCulture)
                End If

                zo = record_date.Year
                doy = record_date.DayOfYear

                ' Year offset starting at 1; daily holds at most 90 years.
                zo = zo - first_year + 1
                ' daily slots: 1 wind (u2), 4 solar radiation, 5 rain, 6 dewpoint (°C), 7 tmax, 8
                ' tmin, 10 ET0, 11 mean temperature. ET0 takes the vapour pressure at the dewpoint.
                daily(zo, doy, 1) = Val(fields(5))
                wind = daily(zo, doy, 1)
                daily(zo, doy, 4) = Val(fields(1))
                rs_ = daily(zo, doy, 4)
                daily(zo, doy, 5) = Val(fields(4))
                daily(zo, doy, 6) = Val(fields(6))
                ' Actual vapour pressure is the saturation pressure at the dewpoint.
                vapour_pressure = es(Val(fields(6)))
                daily(zo, doy, 7) = Val(fields(2))
                tmx = daily(zo, doy, 7)
                daily(zo, doy, 8) = Val(fields(3))
                tmn = daily(zo, doy, 8)

                ' Needs latitude_deg and altitude already read from the station file.
                ET0_PM_FAO(doy, tmx, tmn, rs_, wind, vapour_pressure, eto)
                daily(zo, doy, 10) = eto
                daily(zo, doy, 11) = .5 * (tmx + tmn)
                linea = sr.ReadLine()
            Loop
        End Using


        '--------------------------------------
        'Acumulados semanales de precipitacion, ET0 y temperatura
        '--------------------------------------

        For z = first_year To last_year
            zo = z - first_year + 1
            ' doy restarts each year, so weeks cover days 1..364 and days 365 and 366 enter no
            ' week.
            doy = 0

            For j As Integer = 1 To 52 'Recorre semanas
                et0_sum = 0
                rain_sum = 0
                tem_sum = 0
                n_days = 0

                ' Rain is summed over all seven days; ET0 and temperature are averaged only over
                ' days with ET0 above 0, so unfilled days (0) are left out.
                For p = 1 To 7   ' por semanas

                    doy = doy + 1

                    rain_sum = rain_sum + daily(zo, doy, 5)

                    If daily(zo, doy, 10) > 0 Then
                        et0_sum = et0_sum + daily(zo, doy, 10)
                        tem_sum = tem_sum + daily(zo, doy, 11)
                        n_days = n_days + 1
                    End If

                Next

                ' Guard against dividing by zero; a week with no counted day keeps 0 in et0_week
                ' and tem_week.
                If n_days > 0 Then
                    et0_week(zo, j) = et0_sum / n_days 'promedio 7 días
                    tem_week(zo, j) = tem_sum / n_days 'promedio 7 días
                End If

                rain_week(zo, j) = rain_sum
                ' These accumulators are zeroed here, before the loops below add to them;
                ' repeating it every year changes nothing.
                cont_et0(j) = 0
                cont_tem(j) = 0
                promedio(j) = 0
                desviacion(j) = 0
                promedio_tem(j) = 0
                desviacion_tem(j) = 0
            Next
        Next

        '--------------------------------------
        'Precipitacion media mensual
        '--------------------------------------
        For z = first_year To last_year
            zo = z - first_year + 1
            doy = 0

            ' Mean daily rain per month, total divided by the month's days.
            For zm = 1 To 12

                rain_sum = 0

                ' February counts 28 days, so in a leap year later months read one day earlier
                ' than their calendar days.
                For p = 1 To ndm(zm)
                    doy = doy + 1
                    rain_sum = rain_sum + daily(zo, doy, 5)
                Next

                rain_month(zo, zm) = rain_sum / ndm(zm)

            Next

        Next

        'Promedio y desviacion estandar de temperatura
        For z = first_year To last_year
            zo = z - first_year + 1

            For jt As Integer = 1 To 52
                ' Weeks that had no day with positive ET0 are skipped, as for the ET0 statistics.
                If et0_week(zo, jt) > 0 Then
                    cont_tem(jt) = cont_tem(jt) + 1
                    promedio_tem(jt) = promedio_tem(jt) + tem_week(zo, jt)
                    desviacion_tem(jt) = desviacion_tem(jt) + (tem_week(zo, jt)) ^ 2
                End If

            Next

        Next

        'Promedio y desviacion estandar de ET0
        For z = first_year To last_year
            zo = z - first_year + 1

            For jt As Integer = 1 To 52
                If et0_week(zo, jt) > 0 Then
                    cont_et0(jt) = cont_et0(jt) + 1
                    promedio(jt) = promedio(jt) + et0_week(zo, jt)
                    desviacion(jt) = desviacion(jt) + (et0_week(zo, jt)) ^ 2
                End If

            Next

        Next


        ' Mean, then sample SD as sqrt(E[x²] - mean²) · sqrt(n/(n-1)). Example: two years with 2
        ' and 4 give mean 3, E[x²] 10, sqrt(10 - 9) · sqrt(2/1) = 1.414. Single division by a
        ' count of 0 gives a non-finite result, and so does the n - 1 factor when n is 1.
        For jt As Integer = 1 To 52
            et0_med(jt) = promedio(jt) / cont_et0(jt)
            sd_et0(jt) = Math.Sqrt(desviacion(jt) / cont_et0(jt) - et0_med(jt) ^ 2) * Math.Sqrt(cont_et0(jt) / (cont_et0(jt) - 1))
            promedio(jt) = 0
            desviacion(jt) = 0

            tem_med(jt) = promedio_tem(jt) / cont_tem(jt)
            sd_tem(jt) = Math.Sqrt(desviacion_tem(jt) / cont_tem(jt) - tem_med(jt) ^ 2) * Math.Sqrt(cont_tem(jt) / (cont_tem(jt) - 1))
            promedio(jt) = 0
            desviacion(jt) = 0
        Next

        'Precipitacion semanal y deciles
        cont = last_year - first_year + 1
        For wk As Integer = 1 To 52
            ' Gathers this week's rain totals for every year into slots 1..cont before sorting.
            For zo = 1 To cont
                rain_sorted(zo) = rain_week(zo, wk)
            Next

            ' las precips semanales en arreglo rain_sorted

            Call Selectionsort(rain_sorted, 1, cont)
            ' Level p takes the sorted value at Int(p/10 × cont). Example: 20 years give
            ' rain_sorted(2) for 10 % and rain_sorted(18) for 90 %. With fewer than 10 years the
            ' 10 % level reads rain_sorted(0), which is never written and stays 0.
            For p = 1 To 9
                zj = Int(p / 10 * cont)
                pre_week(wk, p) = rain_sorted(zj)
            Next

        Next

        ' The last year has no next year to finish its season, so seasons run only to last_year -
        ' 1.
        For z = first_year To last_year - 1

            zo = z - first_year + 1
            ' Season start dlf and end dlf1 in day-of-year numbers; for latitudes below 0 both
            ' shift back 180 days, giving 55 and 54, which also spans 365 days in a common year.
            dlf = 235
            dlf1 = 234


            ' Every year divisible by 4 counts as leap. With days_year 365 the season holds 131 +
            ' 234 = 365 days; with 366 it holds 366.
            If Int(z / 4) = z / 4 Then
                days_year = 366

            Else
                days_year = 365
            End If

            If latitude_deg < 0 Then

                dlf = dlf - 180
                dlf1 = dlf1 - 180

            End If


            ' zj is the season position; it continues from the first loop into the second so days
            ' of year z+1 follow those of year z.
            zj = 0

            For zdd = dlf To days_year
                zj = zj + 1
                ' Only slots 1..10 are copied; slot 8 (tmin) is the one read by the frost code.
                For zm = 1 To 10
                    daily_season(zo, zj, zm) = daily(zo, zdd, zm)
                Next

            Next

            For zdd = 1 To dlf1

                zj = zj + 1
                For zm = 1 To 10

                    ' Reads from the next year, zo + 1, which is why the outer loop stops a year
                    ' early.
                    daily_season(zo, zj, zm) = daily(zo + 1, zdd, zm)

                Next
            Next
        Next

        ' Number of complete seasons, one fewer than the years of record.
        cont = last_year - first_year

        ' One full pass per frost threshold; the class arrays are reused for each pass.
        For zq = 1 To 3

            Dim fecha_str As String

            For zo = 1 To cont

                z = zo + first_year - 1

                first_frost(zo) = 0
                last_frost(zo) = 0

                ' Season length follows the calendar year in which the season starts.
                If Int(z / 4) = z / 4 Then
                    days_year = 366

                Else
                    days_year = 365

                End If

                ' first_frost is the first frost day counted from dlf and last_frost the last; 0
                ' means no frost that season. tlim_min of -90 leaves only the upper limit, so the
                ' thresholds are tmin at or below 0, -2 and -4 °C. Days with no record hold 0 and
                ' so meet the 0 °C threshold.
                For zj = 1 To days_year
                    tmn = daily_season(zo, zj, 8)
                    If tmn >= tlim_min(zq) And tmn <= tlim_max(zq) Then
                        first_frost(zo) = zj
                        Exit For
                    End If
                Next

                ' Backward scan from the season end, so last_frost is the latest frost position.
                For zj = days_year To 1 Step -1
                    tmn = daily_season(zo, zj, 8)
                    If tmn > tlim_min(zq) And tmn <= tlim_max(zq) Then
                        last_frost(zo) = zj
                        Exit For
                    End If
                Next


                For zj = 1 To days_year
                    tmn = daily_season(zo, zj, 8)
                    ' tmin_season starts at 0 and is never reset, so each season stores the smaller
                    ' of 0 and its lowest tmin. The three thresholds rescan the same data and get
                    ' the same values.
                    If tmn < tmin_season(zo) Then
                        tmin_season(zo) = tmn 'obtencion de tmin
                    End If

                Next


            Next


            ' Sums restart for each threshold.
            n_first = 0
            n_last = 0
            sum_first = 0
            sum_last = 0
            sum_first2 = 0
            sum_last2 = 0
            sum_tmin = 0
            sum_tmin2 = 0


            For zo = 1 To cont
                ' Only seasons with a frost enter the date statistics, so n_first and n_last are
                ' always equal. The minimum-temperature sums use every season.
                If first_frost(zo) <> 0 Then
                    n_first = n_first + 1
                    sum_first = sum_first + first_frost(zo)
                    sum_first2 = sum_first2 + first_frost(zo) ^ 2
                    n_last = n_last + 1
                    sum_last = sum_last + last_frost(zo)
                    sum_last2 = sum_last2 + last_frost(zo) ^ 2
                End If
                sum_tmin = sum_tmin + tmin_season(zo)
                sum_tmin2 = sum_tmin2 + tmin_season(zo) ^ 2
            Next

            'Promedio y desviacion estandar de la temperatura minima
            mean_tmin = sum_tmin / cont
            ' Sample SD over every season; it comes out the same for all three thresholds, and the
            ' value left after the loop feeds the Gumbel fit.
            sd_tmin = Math.Sqrt(sum_tmin2 / cont - mean_tmin ^ 2) * Math.Sqrt(cont / (cont - 1))

            ' At least two frost seasons, not all on the same first or last day, are needed for a
            ' spread; otherwise all probabilities are set to 0 and no dates are given.
            If n_first > 1 AndAlso sum_first2 / n_first - (sum_first / n_first) ^ 2 > 0 AndAlso sum_last2 / n_last - (sum_last / n_last) ^ 2 > 0 Then
                ' Means and population SD of the frost positions, counted from dlf, not as days of
                ' year.
                mean_first = sum_first / n_first  'dia juliano de inicio
                sd_first = Math.Sqrt(sum_first2 / n_first - mean_first ^ 2)

                mean_last = sum_last / n_last  'dia juliano de fin
                sd_last = Math.Sqrt(sum_last2 / n_last - mean_last ^ 2)

                nclases = 10

                For zb1 = 1 To 2
                    'Paso 1: media de la fecha y su desviación estándar
                    If zb1 = 1 Then
                        mean_day = mean_first
                        sd_day = sd_first
                    Else
                        mean_day = mean_last
                        sd_day = sd_last
                    End If
                    'Paso 2: Seleccion de intervalo
                    li = mean_day - 2 * sd_day
                    Dim ls As Single = mean_day + 2 * sd_day
                    inc = (ls - li) / nclases

                    zj = 0
                    ' A loop with a Single step can run an extra time through rounding, so the zj
                    ' <= nclases guard keeps the class count at 10.
                    For class_start As Single = li To ls Step inc
                        zj = zj + 1

                        If zj <= nclases Then
                            ' normal_01 returns the standard normal CDF, so cdf is the share of
                            ' frosted seasons whose date falls before this class centre.
                            Call normal_01((class_start + inc / 2 - mean_day) / sd_day, cdf)

                            ' Season position 1 is day dlf, so adding dlf - 1 turns a position back
                            ' into a day of year. Past 365 it wraps and class_year marks the
                            ' following year. Example with dlf 235: centre 150 gives 384, i.e. day 19
                            ' of the next year.
                            centre_doy = Int(class_start + inc / 2 + dlf - 1)

                            If centre_doy > 365 Then
                                centre_doy = centre_doy - 365
                                class_year(zb1, zj) = 1
                            Else
                                class_year(zb1, zj) = 0
                            End If
                            class_doy(zb1, zj) = centre_doy

                            ' Fills zdd with the day and zmm with the month of centre_doy.
                            diames(centre_doy, zdd, zmm)
                            class_month(zb1, zj) = zmm
                            class_day(zb1, zj) = zdd
                            ' For first frost the share is the chance that frost has already come
                            ' by the class centre; for last frost, 1 - cdf is the chance it is
                            ' still to come.
                            If zb1 = 1 Then
                                p_frost = cdf
                            Else
                                p_frost = 1 - cdf
                            End If


                            ' Scaled by the share of seasons with any frost. Example: 15 of 20
                            ' seasons frosted and cdf = 0.5 give 37.5 %.
                            class_pct(zb1, zj) = p_frost * n_first / cont * 100

                        End If
                    Next class_start
                Next

                mean_first_doy = mean_first + 233
                If mean_first_doy > 365 Then
                    mean_first_doy = mean_first_doy - 365
                End If

                mean_last_doy = mean_last + 233
                If mean_last_doy > 365 Then
                    mean_last_doy = mean_last_doy - 365
                End If

                diames(mean_first_doy, zdd, zmm)

                diames(mean_last_doy, zdd, zmm)

            Else

                ' No usable spread: means and SDs become 0, and each class gets 0 % and an empty
                ' date.
                mean_first_doy = 0
                sd_first = 0
                mean_last_doy = 0
                sd_last = 0

                For zb1 = 1 To 2
                    For zj = 1 To 10
                        class_doy(zb1, zj) = 0
                        class_pct(zb1, zj) = 0
                        class_month(zb1, zj) = 0
                        fecha(zq, zb1, zj) = Nothing
                    Next
                Next zb1
            End If

            ' Month and day are put in a fixed year, 2000 or 2001 when the centre wrapped, and
            ' parsed as month/day/year with the invariant culture. Example: month 1, day 19,
            ' wrapped, gives "1/19/ 2001".
            For zj = 1 To 10
                yr1 = 2000 + class_year(1, zj)
                yr2 = 2000 + class_year(2, zj)
                frost_pct(zq, 1, zj) = class_pct(1, zj)
                frost_pct(zq, 2, zj) = class_pct(2, zj)
                If class_month(1, zj) <> 0 And Not class_day(1, zj) = 0 Then
                    fecha_str = Trim(Str(class_month(1, zj))) + "/" + Trim(Str(class_day(1, zj))) + "/" + Str(yr1)
                    fecha(zq, 1, zj) = Date.Parse(fecha_str, CultureInfo.InvariantCulture)
                    If class_month(2, zj) <> 0 And Not class_day(2, zj) = 0 Then
                        fecha_str = Trim(Str(class_month(2, zj))) + "/" + Trim(Str(class_day(2, zj))) + "/" + Str(yr2)
                        fecha(zq, 2, zj) = Date.Parse(fecha_str, CultureInfo.InvariantCulture)
                    End If
                End If
            Next

        Next

        ' Moment fit of a Gumbel law for minima: scale = SD/1.283 and location = mean + 0.577 ·
        ' scale. Example: mean -8 and SD 3 give scale 2.338 and location -6.651.
        gumbel_scale = sd_tmin / 1.283
        gumbel_location = mean_tmin + 0.577 * gumbel_scale

        nrisk = 0
        ' tmn runs -30..0 °C, so nrisk goes 1..31 and row r stands for r - 31 °C.
        For tmn = -30 To 0
            p = 0
            nrisk = nrisk + 1
            For pcam As Integer = 10 To 30 Step 10
                p = p + 1

                ' Gumbel law for annual minima: exp(-exp((t - gumbel_location) / gumbel_scale)) is
                ' the chance that one season stays above t. Raising it to pcam and subtracting
                ' from 1 gives the chance that at least one of pcam seasons (10, 20 or 30) falls to
                ' t or below.
                zrisk(nrisk, p) = 1 - (Math.Exp(-Math.Exp((tmn - gumbel_location) / gumbel_scale))) ^ pcam
            Next pcam
        Next

        ' Week wk is labelled by its fourth day: week 1 gives 4 and week 52 gives 361.
        For wk As Integer = 1 To 52
            zdoy(wk) = 4 + (wk - 1) * 7
        Next

        ' Outputs are named after the station chosen in Form1, inside the working directory
        ' captured at the start.
        name_csv = work_dir + "\" + My.Forms.Form1.selected_station
        write_csv(name_csv)

    End Sub

    ''' <summary>
    ''' Writes five CSV files from the module arrays Main fills, so it gives only zeros until Main
    ''' has run. Titles come from Form1.headings at fixed indices.
    ''' </summary>
    Sub write_csv(ByVal name_csv As String)
        Dim row As Integer

        Using sv As New StreamWriter(name_csv + "_frostout.csv")
            sv.WriteLine(My.Forms.Form1.headings(41))
            sv.WriteLine("")
            sv.WriteLine(My.Forms.Form1.headings(36))
            sv.WriteLine(My.Forms.Form1.headings(37))
            sv.WriteLine(My.Forms.Form1.headings(38))
            For row = 1 To 10

                ' Per class row, columns run by threshold (0, -2, -4 °C), each with first-frost
                ' date, its %, last-frost date and its %.
                sv.WriteLine(fecha(1, 1, row) + "," + Str(Math.Round(frost_pct(1, 1, row))) + "," + fecha(1, 2, row) + "," + Str(Math.Round(frost_pct(1, 2, row))) + "," + fecha(2, 1, row) + "," + Str(Math.Round(frost_pct(2, 1, row))) + "," + fecha(2, 2, row) + "," + Str(Math.Round(frost_pct(2, 2, row))) + "," + fecha(3, 1, row) + "," + Str(Math.Round(frost_pct(3, 1, row))) + "," + fecha(3, 2, row) + "," + Str(Math.Round(frost_pct(3, 2, row))))

            Next
        End Using


        Using sp As New StreamWriter(name_csv + "_tmin_abs.csv")
            sp.WriteLine(My.Forms.Form1.headings(39))
            sp.WriteLine("")
            sp.WriteLine("Tmin, 10, 20, 30")

            For row = 1 To 31
                ' Row r labels temperature -31 + r, so row 1 is -30 °C and row 31 is 0 °C; risks
                ' are turned into whole percentages.
                sp.WriteLine(Str(-31 + row) + "," + Str(Math.Round(zrisk(row, 1) * 100)) + "," + Str(Math.Round(zrisk(row, 2) * 100)) + "," + Str(Math.Round(zrisk(row, 3) * 100)))
            Next
        End Using

        Using se As New StreamWriter(name_csv + "_et0.csv")
            se.WriteLine("DOY, ETo avg (mm/d), ETo SD (mm/d)")
            For row = 1 To 52

                ' ET0 mean and SD are rounded to two decimals; rain deciles and frost percentages
                ' below are rounded to whole numbers.
                se.WriteLine(Str(zdoy(row)) + "," + Str(Math.Round(et0_med(row), 2)) + "," + Str(Math.Round(sd_et0(row), 2)))
            Next
        End Using

        Using st As New StreamWriter(name_csv + "_pre_week.csv")
            st.WriteLine(My.Forms.Form1.headings(40))
            st.WriteLine("")
            st.WriteLine("DOY, 10%,20%,30%,40%,50%,60%,70%,80%,90%")

            For row = 1 To 52
                st.WriteLine(Str(zdoy(row)) + "," + Str(Math.Round(pre_week(row, 1))) + "," + Str(Math.Round(pre_week(row, 2))) + "," + Str(Math.Round(pre_week(row, 3))) + "," + Str(Math.Round(pre_week(row, 4))) + "," + Str(Math.Round(pre_week(row, 5))) + "," + Str(Math.Round(pre_week(row, 6))) + "," + Str(Math.Round(pre_week(row, 7))) + "," + Str(Math.Round(pre_week(row, 8))) + "," + Str(Math.Round(pre_week(row, 9))))
            Next
        End Using


        Using st As New StreamWriter(name_csv + "_t_avg.csv")
            st.WriteLine("DOY, T avg (C), T SD (C)")
            For row = 1 To 52
                st.WriteLine(Str(zdoy(row)) + "," + Str(Math.Round(tem_med(row), 2)) + "," + Str(Math.Round(sd_tem(row), 2)))
            Next
        End Using

    End Sub

    ''' <summary>
    ''' Standard normal CDF through a five-term polynomial in t = 1/(1 + 0.2316419·|x|) times the
    ''' normal density, written to FDD. p is first the upper tail for |x| and flips for negative x,
    ''' so 1 - p is the CDF. Example: x = 0 gives t = 1, coefficient sum 1.25331, times density
    ''' 0.39894, so p = 0.5 and FDD = 0.5.
    ''' </summary>
    Sub normal_01(ByVal XV As Single, ByRef FDD As Single)
        Dim u1, u2, u3, u4, u5, u6, t, p, z As Single

        u1 = 0.31938154
        u2 = -0.35656378
        u3 = 1.7814779
        u4 = -1.8212559
        u5 = 1.3302745
        u6 = 0.2316419
        t = 1 / (1 + u6 * Math.Abs(XV))
        z = 1 / (Math.Sqrt(2 * PI)) * Math.Exp(-XV ^ 2 / 2)
        p = (u1 * t + u2 * t ^ 2 + u3 * t ^ 3 + u4 * t ^ 4 + u5 * t ^ 5) * z

        If XV < 0 Then
            p = 1 - p
        End If

        FDD = 1 - p

    End Sub

    ''' <summary>
    ''' Rational approximation of the normal quantile: qv at or below 0.5 gives a positive z that
    ''' leaves an upper-tail share qv, and larger qv gives the negative mirror. Example: qv = 0.5
    ''' gives t = sqrt(ln 4) = 1.1774 and ratio 1.1774, so z ≈ 0. The result has no declared type,
    ''' so it is returned as Object.
    ''' </summary>
    Function invnormal(ByVal qv As Single)

        Dim cc0, cc1, cc2, dd1, dd2, dd3 As Single
        Dim zz, t As Single

        cc0 = 2.515517
        cc1 = 0.802853
        cc2 = 0.010328
        dd1 = 1.432788
        dd2 = 0.189269
        dd3 = 0.001308
        If qv <= 0.5 Then
            t = Math.Sqrt(Math.Log(1 / qv ^ 2))
        Else
            t = Math.Sqrt(Math.Log(1 / (1 - qv) ^ 2))
        End If
        zz = t - ((cc0 + cc1 * t + cc2 * t ^ 2) / (1 + dd1 * t + dd2 * t ^ 2 + dd3 * t ^ 3))
        If qv > 0.5 Then
            zz = -zz
        End If


        invnormal = zz

    End Function

    ''' <summary>
    ''' Counts days month by month through ndm until the count equals DOY, then leaves both loops
    ''' with the current month and day. Example: DOY 40 passes January's 31 days and stops at
    ''' February day 9. DOY is ByVal, so turning 0 into 1 does not reach the caller.
    ''' </summary>
    Sub diames(ByVal DOY As Integer, ByRef DIA As Integer, ByRef MES As Integer)
        'Retorna el día (DIA) y mes (MES) de un determinado día Juliano (DOY)
        '------------------------------------------------------------

        Dim MesNum, cont, contmes As Integer


        If DOY = 0 Then
            DOY = 1
        End If

        cont = 0
        For MesNum = 1 To 12

            For contmes = 1 To ndm(MesNum)
                cont = cont + 1
                If DOY = cont Then
                    GoTo 30
                End If

            Next
        Next

30:     MES = MesNum
        DIA = contmes

    End Sub


    ''' <summary>
    ''' Uses the module's latitude_deg and altitude, not parameters, so Main must load them first.
    ''' The ratio of measured to extraterrestrial radiation sets a cloud factor, clipped to 0..1 and
    ''' then mapped to 0.1..1. Net radiation is 0.77 · rs minus net long-wave radiation, and the
    ''' energy and vapour-deficit terms are divided by the latent heat LH to turn MJ into mm of
    ''' water.
    ''' </summary>
    Sub ET0_PM_FAO(ByVal DOY As Integer, ByVal tx As Single, ByVal tn As Single, _
                                ByVal rs As Single, ByVal u2 As Single, ByVal e As Single, ByRef et0_pm As Single)
        'Calcula la evapotranspiración de referencia diaria ET0 (mm/dia) mediante
        'la ecuación de Penman-Monteith de la FAO. Ver el documento 56 de la FAO
        '--------------------------------------------
        Dim Tmed, FC, CGHS, pa, LH As Single

        Dim Vpd, BW, BT, BL As Single

        'Cloudiness fraction
        FC = (rs / RS_EXTRA(latitude_deg, DOY) - 0.25) / 0.5
        'Limit values to 0-1
        FC = Max(FC, 0)
        FC = Min(FC, 1)
        Tmed = 0.5 * (tx + tn)
        Vpd = 0.5 * (es(tx) + es(tn)) - e
        LH = 2.5 - 0.002361 * Tmed 'Calor latente de vaporizacion (MJ/kg)

        ' Air pressure in kPa falls linearly with altitude; 0 m gives 101.3.
        pa = 101.3 - 0.0115 * altitude 'Atmospheric pressure
        CGHS = 0.000646 * (1 + 0.000946 * Tmed) * pa 'Constante psicrométrica (kPa/°C)
        '--------------------
        'Net long wave radiation
        '--------------------
        BL = 0.00000000245 * ((273 + tx) ^ 4 + (273 + tn) ^ 4)  'El día y la noche
        '----------------------
        'Net radiation over the crop
        '----------------------
        BW = 0.34 - 0.14 * e ^ 0.5
        FC = 0.9 * FC + 0.1
        BT = 0.77 * rs - BL * BW * FC
        et0_pm = (delta(Tmed) * BT + 0.5 * Vpd * u2) / (delta(Tmed) + CGHS * (1 + 0.332 * u2)) / LH


    End Sub


    ''' <summary>
    ''' Integrates extraterrestrial radiation over the day in 48 half-hour steps. Each step takes
    ''' the hour angle, the zenith angle for the given latitude and declination, and the solar
    ''' constant 1370 W/m² scaled by Earth–Sun distance, and adds watts × 1800 s; dividing by 1e6
    ''' gives MJ/m² per day.
    ''' </summary>
    Function RS_EXTRA(ByVal latitude_deg As Single, ByVal day As Integer) As Single
        'Returns: Extraterrestrial Radiation, in MJ/m2 dia, to the indicated day
        '------------------------------------------------------------------------
        Dim DX, lat_rad, cos_zenith, declinacion, Ra_w, Ra_j, omega, i As Single
        Dim ang_ex_day, zenith As Single

        'Parameters: latitude (grados decimales), dia (1 a 365)
        DX = 0.5 '1/2 hora, (desplazamiento).
        declinacion = declination(latitude_deg, day) 'declinación solar
        lat_rad = latitude_deg * PI / 180 ' En radianes
        Ra_j = 0
        ang_ex_day = 360.0 * day * PI / (365 * 180)

        For i = (DX / 2) To (24 - DX / 2) Step DX

            ' Hour angle is 15° per hour from solar noon; i + DX/2 runs 0.5..24 h, so each step
            ' sits half an hour past i.
            omega = (i + DX / 2.0 - 12) * 15 * PI / 180 'En radianes.
            '-----------
            'ángulo_solar
            '-----------
            cos_zenith = Sin(lat_rad) * Sin(declinacion) + Cos(lat_rad) * Cos(declinacion) * Cos(omega)
            ' With s = cos_zenith, atan of sqrt(1 - s²)/s gives the zenith angle when s > 0 and a
            ' negative value below the horizon, which the test drops.
            zenith = Atan(Sqrt(1 - cos_zenith ^ 2) / cos_zenith)

            If zenith > 0 Then

                '------------
                'Extraterrestrial Radiation.
                '------------
                Ra_w = 1370 * (1 + 0.033 * Cos(ang_ex_day)) * Cos(zenith)
                Ra_j = Ra_j + Ra_w * 3600.0 * DX 'J/m2.
            End If
        Next
        RS_EXTRA = Ra_j / 1000000.0


    End Function

    ''' <summary>
    ''' Fourier series in the day angle B, which is 0 on day 1, giving the declination in radians;
    ''' the latitude parameter does not enter the sum.
    ''' </summary>
    Function declination(ByVal latitude_deg As Single, ByVal day As Integer) As Single

        'Returns the solar declination to the indicated day.
        'ANGLE IN RADIANS.
        'EQUATION 24, FAO in radians
        Dim B, Dfourier1, Dfourier2 As Single
        B = ((2 * PI) * (day - 1)) / 365
        Dfourier1 = 2 * B 'Angle in radians 
        Dfourier2 = 3 * B 'Angle in radians 
        'EQUATION 24, FAO
        declination = 0.006918 - 0.399912 * Cos(B) + 0.070257 * Sin(B) - 0.006758 * Cos(Dfourier1) + 0.000907 * Sin(Dfourier1) - 0.002697 * Cos(Dfourier2) + 0.00148 * Sin(Dfourier2)

    End Function

    ''' <summary>
    ''' On equal values the second argument is returned.
    ''' </summary>
    Function Min(ByVal ZZ1 As Single, ByVal ZZ2 As Single) As Single
        'Retorna el menor de dos valores suministrados
        '-----------------------------
        If ZZ1 < ZZ2 Then
            Min = ZZ1
        Else
            Min = ZZ2
        End If

    End Function

    Function Max(ByVal ZZ1 As Single, ByVal ZZ2 As Single) As Single
        'Retorna el mayor de dos valores suministrados
        '----------------------------------------------

        If ZZ1 < ZZ2 Then
            Max = ZZ2
        Else
            Max = ZZ1
        End If

    End Function

    ''' <summary>
    ''' Fourth-order polynomial in °C giving Pa, divided by 1000 for kPa. Example: 0 °C gives 0.617
    ''' kPa and 20 °C gives 2.338 kPa.
    ''' </summary>
    Function es(ByVal ta As Single) As Single
        'Presion de saturacion de vapor, en kPa
        '-------------------------------------
        Dim a0 As Single = 617.4
        Dim a1 As Single = 42.22
        Dim a2 As Single = 1.675
        Dim a3 As Single = 0.01408
        Dim a4 As Single = 0.0005818

        es = (a0 + a1 * ta + a2 * ta ^ 2 + a3 * ta ^ 3 + a4 * ta ^ 4) / 1000


    End Function

    ''' <summary>
    ''' Term-by-term derivative of the es polynomial, in kPa/°C. Example: 20 °C gives (42.22 + 67 +
    ''' 16.896 + 18.618)/1000 = 0.145.
    ''' </summary>
    Function delta(ByVal ta As Single) As Single
        'Calcula la pendiente de la curva presión de saturación de vapor - temperatura del aire
        Dim a1 As Single = 42.22
        Dim a2 As Single = 1.675
        Dim a3 As Single = 0.01408
        Dim a4 As Single = 0.0005818

        delta = (a1 + 2 * a2 * ta + 3 * a3 * ta ^ 2 + 4 * a4 * ta ^ 3) / 1000

    End Function


    ''' <summary>
    ''' Sorts list(low) to list(high) ascending. The array is passed ByVal, but that copies only the
    ''' reference, so the caller's array is sorted.
    ''' </summary>
    Sub Selectionsort(ByVal list() As Single, ByVal low As Integer, ByVal high As Integer)
        'Algoritmo de ordenamiento de selección
        ' ---------------------------------

        Dim smallest As Single
        Dim x As Integer


        ' Each pass finds the smallest value among positions i..high and swaps it into position i.
        For i As Integer = low To high - 1
            smallest = list(i)
            x = i

            For j As Integer = i + 1 To high
                If list(j) < smallest Then
                    smallest = list(j)
                    x = j
                End If
            Next

            ' Writing list(i) into list(x) before setting list(i) completes the swap; when x
            ' equals i both lines write the same value.
            list(x) = list(i)
            list(i) = smallest
        Next
    End Sub

    ''' <summary>
    ''' Copies the station CSV into a DSSAT weather file: a title, a station line with latitude and
    ''' longitude padded to fixed columns and -99.0 for unknown site values, then one line per
    ''' record of year plus 3-digit day of year followed by six-character SRAD, TMAX, TMIN, RAIN,
    ''' DEWP and WIND fields.
    ''' </summary>
    Sub write_dssat_weather(ByVal name_loc As String, ByVal weather_file As String, ByVal weather_dssat As String, ByVal lat As Single, ByVal longi As Single)
        Dim buff_dia, dia_year_str As String
        Dim year_, dia_year As Integer
        'dia_v stores parsed values of climate
        Dim dia_v(6) As Single
        Dim record_date As Date


        Using st As New StreamReader(weather_file)
            Using sw As New StreamWriter(weather_dssat)

                '----------------------- header DSSAT file
                sw.WriteLine("$WEATHER DATA : " + name_loc)
                sw.WriteLine("")


                sw.WriteLine("@ INSI      LAT     LONG  ELEV   TAV   AMP REFHT WNDHT")
                Dim lat_str As String = lat.ToString("00.000")
                Dim long_str As String = longi.ToString("0.000")

                Dim spc1 As String
                Dim spc2 As String

                ' The space count keeps the field at nine characters. Example: -12.345 formats as
                ' "-12.345" (7 characters, 2 spaces) and 5.5 as "05.500" (6, 3 spaces).
                If lat_str.Length = 5 Then
                    spc1 = "    "
                ElseIf lat_str.Length = 6 Then
                    spc1 = "   "
                ElseIf lat_str.Length = 7 Then
                    spc1 = "  "

                End If

                ' Same padding for longitude. Example: -75.2 gives "-75.200" with 2 spaces and 8.1
                ' gives "8.100" with 4.
                If long_str.Length = 5 Then
                    spc2 = "    "
                ElseIf long_str.Length = 6 Then
                    spc2 = "   "
                ElseIf long_str.Length = 7 Then
                    spc2 = "  "

                End If


                sw.WriteLine("  " + name_loc + spc1 + lat_str + spc2 + long_str + " -99.0 -99.0 -99.0 -99.0 -99.0")

                sw.WriteLine("@  DATE  SRAD  TMAX  TMIN  RAIN  DEWP  WIND")

                Dim linea As String

                ' The first ReadLine skips the header and the second fetches the first record;
                ' each pass reads the next line right after parsing.
                linea = st.ReadLine()
                linea = st.ReadLine()
                Do While Not linea Is Nothing


                    Dim fields() As String = linea.Split(",")

                    If My.Forms.Form1.date_format_us_cb.Checked = True Then
                        record_date = Date.ParseExact(Trim(fields(0)), "MM/dd/yyyy", CultureInfo.InvariantCulture)
                    Else
                        record_date = Date.ParseExact(Trim(fields(0)), "dd/MM/yyyy", CultureInfo.InvariantCulture)
                    End If

                    ' dia_v(1..6) hold solar radiation, tmax, tmin, rain, wind and dewpoint, the
                    ' same column order Main uses.
                    For k As Integer = 1 To 6
                        dia_v(k) = Val(fields(k))
                    Next
                    linea = st.ReadLine()
                    year_ = record_date.Year
                    dia_year = record_date.DayOfYear

                    ' Day of year is zero-padded to three digits. Example: day 7 of 2005 gives
                    ' "2005007".
                    buff_dia = Trim(Str(dia_year))
                    If Len(buff_dia) = 3 Then
                        dia_year_str = buff_dia
                    ElseIf Len(buff_dia) = 2 Then
                        dia_year_str = "0" + buff_dia
                    Else
                        dia_year_str = "00" + buff_dia
                    End If

                    Dim srad, tmax, rain, tmin, wind As String
                    Dim dewp As String

                    Dim tmax_, tmin_, rain_, srad_, wind_ As String

                    ' For values of 10 or more, "00.0" prints the same as "0.0"; either way one
                    ' decimal is kept.
                    If dia_v(1) >= 10 Then
                        srad_ = dia_v(1).ToString("00.0", CultureInfo.InvariantCulture)
                    Else
                        srad_ = dia_v(1).ToString("0.0", CultureInfo.InvariantCulture)

                    End If
                    If dia_v(5) >= 10 Then
                        wind_ = dia_v(5).ToString("00.0", CultureInfo.InvariantCulture)
                    Else
                        wind_ = dia_v(5).ToString("0.0", CultureInfo.InvariantCulture)
                    End If
                    If dia_v(2) >= 10 Then
                        tmax_ = dia_v(2).ToString("00.0", CultureInfo.InvariantCulture)
                    ElseIf dia_v(2) >= 0 Then
                        tmax_ = dia_v(2).ToString("0.0", CultureInfo.InvariantCulture)
                    ElseIf dia_v(2) <= -10 Then
                        tmax_ = dia_v(2).ToString("00.0", CultureInfo.InvariantCulture)
                    Else
                        tmax_ = dia_v(2).ToString("0.0", CultureInfo.InvariantCulture)
                    End If

                    If dia_v(3) >= 10 Then
                        tmin_ = dia_v(3).ToString("00.0", CultureInfo.InvariantCulture)
                    ElseIf dia_v(3) >= 0 Then
                        tmin_ = dia_v(3).ToString("0.0", CultureInfo.InvariantCulture)
                    ElseIf dia_v(3) <= -10 Then
                        tmin_ = dia_v(3).ToString("00.0", CultureInfo.InvariantCulture)
                    Else
                        tmin_ = dia_v(3).ToString("0.0", CultureInfo.InvariantCulture)
                    End If

                    If dia_v(4) >= 100 Then
                        rain_ = dia_v(4).ToString("000.0", CultureInfo.InvariantCulture)
                    ElseIf dia_v(4) >= 10 Then
                        rain_ = dia_v(4).ToString("00.0", CultureInfo.InvariantCulture)
                    Else
                        rain_ = dia_v(4).ToString("0.0", CultureInfo.InvariantCulture)
                    End If

                    ' Pads srad, tmax, tmin, rain and dewpoint to six characters each. Example:
                    ' 9.5 gets three spaces and -12.3 one.
                    dewp = "   "
                    If srad_.Length = 4 Then
                        srad = "  "
                    Else
                        srad = "   "
                    End If

                    ' Wind also ends up six characters wide. Example: 3.2 gets three spaces and
                    ' 12.4 two.
                    If wind_.Length = 4 Then
                        wind = "  "
                    Else
                        wind = "   "
                    End If
                    If tmax_.Length = 5 Then
                        tmax = " "
                    ElseIf tmax_.Length = 4 Then
                        tmax = "  "
                    Else
                        tmax = "   "
                    End If
                    If tmin_.Length = 5 Then
                        tmin = " "
                    ElseIf tmin_.Length = 4 Then
                        tmin = "  "
                    Else
                        tmin = "   "
                    End If

                    If rain_.Length = 5 Then
                        rain = " "
                    ElseIf rain_.Length = 4 Then
                        rain = "  "
                    Else
                        rain = "   "
                    End If

                    Dim dewp_ As String
                    dewp_ = dia_v(6).ToString("0.0", CultureInfo.InvariantCulture)
                    ' dewp keeps its three-space default when the text is three characters long,
                    ' as for 7.5.
                    If dewp_.Length = 5 Then
                        dewp = " "
                    ElseIf dewp_.Length = 4 Then
                        dewp = "  "
                    End If

                    sw.WriteLine(Trim(Str(year_)) + dia_year_str + srad + srad_ + tmax + tmax_ + tmin + tmin_ + rain + rain_ + dewp + dewp_ + wind + wind_)


                Loop
            End Using
        End Using

    End Sub
    ''' <summary>
    ''' Keeps only the file name, without folders, so Main can take the location code from its first
    ''' four characters.
    ''' </summary>
    Private Function GetFileName(path As String) As String

        Return System.IO.Path.GetFileName(path)

    End Function


End Module
