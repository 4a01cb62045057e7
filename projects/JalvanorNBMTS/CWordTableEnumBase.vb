''' <summary>
''' Table layouts of the Word values part.
''' </summary>
Friend MustInherit Class CWordTableEnumBase

    ''' <summary>
    ''' Column of the first value that has a signal status, passed as the status offset to the
    ''' column writers: WPH/WPH2 and WPV rows hold index or result type, date/time, then the value.
    ''' </summary>
    Friend Enum ColumnSlotType
        WPH_WPH2 = 2
        WPV = 2
    End Enum

End Class
