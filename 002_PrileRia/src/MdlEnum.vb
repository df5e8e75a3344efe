''' <summary>
''' The values start at 1, and 0 is not a defined state.
''' </summary>
Public Enum EGxState
    None = 0
    Unknown = 0
    Start = 1     '开工
    Pause = 2    '暂停
    Complete = 3 '完工
    启动 = 1
    开工 = 1
    完工 = 3
    FAction_1 = 1
    FAction_2 = 2
    FAction_3 = 3
End Enum

Public Enum EGxStateJJ
    All = 0
    NotStart = 1             '未开始的
    Starting = 2             '正在进行中
    StartComplete = 3        '已完工的
    Detail = 4               '单据明细
End Enum
