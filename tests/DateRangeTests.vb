' The date ranges the jobs take their periods from (週間, 月間, 半期, 年間): cls共通.mCls日付管理.
Option Strict On

Public Class DateRangeTests

    Private Shared Function Ranges(ByVal intDate As Integer, ByVal intWeek As Integer, ByVal intFirst As Integer, ByVal intClose As Integer) As cls共通.mCls日付管理
        Dim d As New cls共通.mCls日付管理 With {.mintStartDate = intDate, .mintEndDate = intDate, .mint週開始 = intWeek, .mint期首 = intFirst, .mint締日 = intClose}
        d.Fnc日付範囲取得()
        d.Fnc年月範囲取得()
        Return d
    End Function

    ' The week starts on the last first weekday on or before the date and has 7 days.
    Public Sub TestWeekFromFirstWeekday()
        Dim d As cls共通.mCls日付管理 = Ranges(20261125, 1, 1, 0)
        Equal("20261123-20261129", d.mintStart週日付 & "-" & d.mintEnd週日付, "Wednesday, weeks from Monday")
        d = Ranges(20261125, 3, 1, 0)
        Equal("20261125-20261201", d.mintStart週日付 & "-" & d.mintEnd週日付, "Wednesday, weeks from Wednesday")
    End Sub

    ' The month runs from the day after one closing day to the next; closing day 0 is month end.
    Public Sub TestClosingMonth()
        Dim d As cls共通.mCls日付管理 = Ranges(20120312, 0, 4, 20)
        Equal("20120221-20120320", d.mintStart月日付 & "-" & d.mintEnd月日付, "12 March, closing day 20")
        d = Ranges(20120321, 0, 4, 20)
        Equal("20120321-20120420", d.mintStart月日付 & "-" & d.mintEnd月日付, "21 March, closing day 20")
        d = Ranges(20120312, 0, 4, 0)
        Equal("20120301-20120331", d.mintStart月日付 & "-" & d.mintEnd月日付, "12 March, month end")
        d = Ranges(20120229, 0, 4, 30)
        Equal("20120131-20120229", d.mintStart月日付 & "-" & d.mintEnd月日付, "29 February, closing day 30")
    End Sub

    ' The business year starts with its first month, the half years with it and six months later;
    ' their edges are closing days.
    Public Sub TestHalfYearAndYear()
        Dim d As cls共通.mCls日付管理 = Ranges(20121125, 0, 3, 20)
        Equal("20120821-20130220", d.mintStart２半日付 & "-" & d.mintEnd２半日付, "second half, first month 3, closing day 20")
        Equal("20120221-20130220", d.mintStart年日付 & "-" & d.mintEnd年日付, "year, first month 3, closing day 20")
        d = Ranges(20130115, 0, 4, 0)
        Equal("20121001-20130331", d.mintStart２半日付 & "-" & d.mintEnd２半日付, "second half, first month 4, month end")
        Equal("20120401-20130331", d.mintStart年日付 & "-" & d.mintEnd年日付, "year, first month 4, month end")
        d = Ranges(20120510, 0, 4, 0)
        Equal("20120401-20120930", d.mintStart２半日付 & "-" & d.mintEnd２半日付, "first half, first month 4")
    End Sub

End Class
