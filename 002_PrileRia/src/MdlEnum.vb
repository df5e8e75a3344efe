''' <summary>
''' The values start at 1, and 0 is not a defined state.
''' </summary>
Public Enum EGxState
    Start = 1     '开工
    Pause = 2    '暂停
    Complete = 3 '完工
End Enum

Public Enum EGxStateJJ
    NotStart = 1             '未开始的
    Starting = 2             '正在进行中
    StartComplete = 3        '已完工的
    Detail = 4               '单据明细
End Enum
