Module modFuncions

    Public Function aSqlString(xStr As String) As String

        aSqlString = "'" & Replace(xStr, "'", "''") & "'"

    End Function

    Public Function aSqlDate(xDate As Date, Optional xNullSiDataBuida As Boolean = True) As String

        ' Dates equal to the empty-date sentinel pbDataBuida are written as SQL NULL, not as a
        ' date literal, unless xNullSiDataBuida is False.
        If xNullSiDataBuida And xDate = pbDataBuida Then
            aSqlDate = "NULL"
        Else
            aSqlDate = Format(xDate, "#MM/dd/yyyy#")
        End If

    End Function

    Public Function aSqlPunt(xNumèric As Object) As String

        ' CStr follows the current culture, so a decimal comma is turned into a point: 12,5 gives
        ' 12.5.
        aSqlPunt = Replace(CStr(xNumèric), ",", ".")

    End Function

    Public Function aSqlBoolean(xBoolean As Object) As String

        aSqlBoolean = IIf(CBool(xBoolean), "-1", "0")

    End Function

    Public Function aMySqlDateTime(xDate As Date) As String

        aMySqlDateTime = Format(xDate, "yyyy-MM-dd HH:mm:ss")

    End Function

End Module
