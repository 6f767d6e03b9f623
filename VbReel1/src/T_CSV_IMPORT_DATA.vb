Public Structure T_CSV_IMPORT_DATA
    Dim updatePeriodDO As UShort            ' SAMPLING PERIOD [ms]
    ''' <summary>
    ''' Long is a 64-bit integer in VB.NET.
    ''' </summary>
    Dim N_campioni_acquisiti As Long
End Structure
