' Stand-in for Microsoft Excel's COM object model used by IxleVan: the Excel constants the program
' passes and compares, with Excel's own values.
Namespace Excel
    Public Enum XlHAlign
        xlHAlignGeneral = 1
        xlHAlignCenter = -4108
        xlHAlignCenterAcrossSelection = 7
        xlHAlignLeft = -4131
        xlHAlignRight = -4152
    End Enum
    Public Enum XlVAlign
        xlVAlignBottom = -4107
        xlVAlignCenter = -4108
        xlVAlignDistributed = -4117
        xlVAlignJustify = -4130
        xlVAlignTop = -4160
    End Enum
    ''' <summary>
    ''' Excel's Constants enumeration holds many more values; this stub defines only xlCenter.
    ''' </summary>
    Public Enum Constants
        xlCenter = -4108
    End Enum
    Public Enum XlDirection
        xlDown = -4121
        xlUp = -4162
    End Enum
    Public Enum XlLineStyle
        xlContinuous = 1
        xlLineStyleNone = -4142
    End Enum
    ''' <summary>
    ''' Excel also has hairline, medium and thick weights; this stub defines only xlThin.
    ''' </summary>
    Public Enum XlBorderWeight
        xlThin = 2
    End Enum
    Public Enum XlColorIndex
        xlColorIndexAutomatic = -4105
        xlColorIndexNone = -4142
    End Enum
    Public Enum XlPattern
        xlPatternSolid = 1
        xlPatternNone = -4142
    End Enum
    Public Enum XlBordersIndex
        xlDiagonalDown = 5
        xlDiagonalUp = 6
        xlEdgeLeft = 7
        xlEdgeTop = 8
        xlEdgeBottom = 9
        xlEdgeRight = 10
        xlInsideVertical = 11
        xlInsideHorizontal = 12
    End Enum
    Public Enum XlFindLookIn
        xlValues = -4163
    End Enum
    Public Enum XlLookAt
        xlWhole = 1
        xlPart = 2
    End Enum
    Public Enum XlSearchOrder
        xlByRows = 1
        xlByColumns = 2
    End Enum
    Public Enum XlSearchDirection
        xlNext = 1
        xlPrevious = 2
    End Enum
    Public Enum XlWindowState
        xlMaximized = -4137
        xlMinimized = -4140
        xlNormal = -4143
    End Enum
End Namespace
