''' <summary>
''' Names the three results of comparing a first value with a second.
''' </summary>
Public Enum CompareResult As Integer
    FirstIsSmallerThanSecond = -1
    FirstIsEqualToSecond = 0
    FirstIsBiggerThanSecond = 1
End Enum
