' Stand-in for cls共通.mCls日付管理 of the retail system's common library: the week, closing
' month, business half year and business year around a date (all yyyymmdd Integers).
Option Strict On

Namespace cls共通

    Public Class mCls日付管理
        Public mintStartDate, mintEndDate As Integer
        ''' <summary>First weekday (0 = Sunday … 6), first month of the business year, closing
        ''' day (0 = month end).</summary>
        Public mint週開始, mint期首, mint締日 As Integer
        Public mintStart週日付, mintEnd週日付 As Integer
        Public mintStart月日付, mintEnd月日付 As Integer
        Public mintStart２半日付, mintEnd２半日付 As Integer
        Public mintStart年日付, mintEnd年日付 As Integer

        Private Shared Function ToDate(ByVal intDate As Integer) As Date
            Return New Date(intDate \ 10000, intDate \ 100 Mod 100, intDate Mod 100)
        End Function

        Private Shared Function ToInt(ByVal dtm As Date) As Integer
            Return dtm.Year * 10000 + dtm.Month * 100 + dtm.Day
        End Function

        ' The closing date of month index mi (year * 12 + month - 1).
        Private Function CloseOf(ByVal mi As Integer) As Date
            Dim intDays As Integer = Date.DaysInMonth(mi \ 12, mi Mod 12 + 1)
            Return New Date(mi \ 12, mi Mod 12 + 1, If(mint締日 <= 0 OrElse mint締日 > intDays, intDays, mint締日))
        End Function

        ''' <summary>The week that starts on the last mint週開始 weekday on or before the date.</summary>
        Public Function Fnc日付範囲取得() As Boolean
            Dim dtm As Date = ToDate(mintStartDate)
            Dim dtmStart As Date = dtm.AddDays(-((CInt(dtm.DayOfWeek) - mint週開始 + 7) Mod 7))
            mintStart週日付 = ToInt(dtmStart)
            mintEnd週日付 = ToInt(dtmStart.AddDays(6))
            Return True
        End Function

        ''' <summary>The closing month holding the date, and the business half year and year
        ''' (from mint期首) holding that month.</summary>
        Public Function Fnc年月範囲取得() As Boolean
            Dim dtm As Date = ToDate(mintStartDate)
            Dim mi As Integer = dtm.Year * 12 + dtm.Month - 1
            If dtm > CloseOf(mi) Then mi += 1
            mintStart月日付 = ToInt(CloseOf(mi - 1).AddDays(1))
            mintEnd月日付 = ToInt(CloseOf(mi))
            Dim intOff As Integer = ((mi Mod 12) - (mint期首 - 1) + 12) Mod 12
            Dim miYear As Integer = mi - intOff
            mintStart年日付 = ToInt(CloseOf(miYear - 1).AddDays(1))
            mintEnd年日付 = ToInt(CloseOf(miYear + 11))
            Dim miHalf As Integer = miYear + (intOff \ 6) * 6
            mintStart２半日付 = ToInt(CloseOf(miHalf - 1).AddDays(1))
            mintEnd２半日付 = ToInt(CloseOf(miHalf + 5))
            Return True
        End Function
    End Class

End Namespace
