''' <summary>
''' Declares two value structures: a time split into hour, minute and second, and a date split into
''' day, month and year, each with an integer beside them.
''' </summary>
Module ExcelTime
    Public Structure sExcelTime
        Dim TimeExcel As Integer
        Dim Hour As Integer
        Dim Min As Integer
        Dim Sec As Integer
    End Structure
    Public Structure sExcelDate
        Dim DateExcel As Integer
        Dim Day As Integer
        Dim Month As Integer
        Dim Year As Integer
    End Structure

End Module
