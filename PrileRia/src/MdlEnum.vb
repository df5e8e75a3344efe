''' <summary>
''' The values start at 1, as t_gxtime.FAction stores them; None (0) is no state, such as an empty
''' grid name or a state not yet picked.
''' </summary>
Public Enum EGxState
    None = 0
    Start = 1     '开工
    Pause = 2    '暂停
    Complete = 3 '完工
End Enum

Public Enum EGxStateJJ
    All = 0
    NotStart = 1             '未开始的
    Starting = 2             '正在进行中
    StartComplete = 3        '已完工的
    Detail = 4               '单据明细
End Enum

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
