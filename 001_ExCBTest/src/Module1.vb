''' <summary>
''' Gives whole years since a birth date: days over 365.25, floored.
''' </summary>
Module Module1

    Public Function Calc_Actual_Age(ByVal BirthDate As Date) As Integer
        Return CInt(Int((Today - BirthDate).Days / 365.25))
    End Function

End Module
