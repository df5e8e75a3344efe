''' <summary>
''' How a hook saves one scan: AutoNext is the single piece that a serial-number scan starts and
''' completes at once, so it is also the quantity the scan row carries.
''' </summary>
Public Enum EntryAction3
    AutoNext = 1
End Enum

''' <summary>
''' Class type ids of the bills the customer hooks validate. The injection records are the
''' T_GxTime rows of the process-scan class 28501.
''' </summary>
Public Enum EDbClass
    注射 = 28501
End Enum
