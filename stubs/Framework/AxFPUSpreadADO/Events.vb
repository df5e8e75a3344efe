' Stand-in for the event-argument classes of the FarPoint Spread ActiveX wrapper (AxFPUSpreadADO),
' and the enum of its type library (FPUSpreadADO.OperationModeConstants).
Namespace AxFPUSpreadADO

    ''' <summary>A click on a cell: 1-based Col and Row, 0 for a header.</summary>
    Public Class _DSpreadEvents_ClickEvent
        Public Col As Integer
        Public Row As Integer
        Public Sub New(col As Integer, row As Integer)
            Me.Col = col
            Me.Row = row
        End Sub
    End Class

    Public Class _DSpreadEvents_DblClickEvent
        Public Col As Integer
        Public Row As Integer
        Public Sub New(col As Integer, row As Integer)
            Me.Col = col
            Me.Row = row
        End Sub
    End Class

    ''' <summary>A click on a button cell.</summary>
    Public Class _DSpreadEvents_ButtonClickedEvent
        Public Col As Integer
        Public Row As Integer
        Public ButtonDown As Short
        Public Sub New(col As Integer, row As Integer, buttonDown As Short)
            Me.Col = col
            Me.Row = row
            Me.ButtonDown = buttonDown
        End Sub
    End Class

    ''' <summary>The user changed the width of the columns Col1 to Col2.</summary>
    Public Class _DSpreadEvents_ColWidthChangeEvent
        Public Col1 As Integer
        Public Col2 As Integer
        Public Sub New(col1 As Integer, col2 As Integer)
            Me.Col1 = col1
            Me.Col2 = col2
        End Sub
    End Class

    ''' <summary>The user moves column Col to the 1-based display Position; Cancel keeps it where it was.</summary>
    Public Class _DSpreadEvents_BeforeColMoveEvent
        Public Col As Integer
        Public Position As Integer
        Public Cancel As Boolean
        Public Sub New(col As Integer, position As Integer, cancel As Boolean)
            Me.Col = col
            Me.Position = position
            Me.Cancel = cancel
        End Sub
    End Class

    ''' <summary>A key pressed in the grid, with the active cell.</summary>
    Public Class CellKeyEventArgs
        Inherits KeyEventArgs
        Public ReadOnly Col As Integer
        Public ReadOnly Row As Integer
        Public Sub New(keyData As Keys, col As Integer, row As Integer)
            MyBase.New(keyData)
            Me.Col = col
            Me.Row = row
        End Sub
    End Class

End Namespace

Namespace FPUSpreadADO

    Public Enum OperationModeConstants
        OperationModeNormal = 0
        OperationModeRow = 2
    End Enum

End Namespace
