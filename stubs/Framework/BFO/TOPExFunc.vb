' Stand-in for the host's customer extension object (Env.oTOPExFunc, BFO.Common.ITOPExFunc): the
' host builds it for the customer named in its settings (e.g. App_PRINETO). It tells a plug-in's
' form which customer sub-function to load and passes every customer bill check.
Namespace BFO.Common

    Public Class TOPExFunc
        Implements ITOPExFunc

        ''' <summary>The customer hook name, e.g. "App_PRINETO".</summary>
        Public ReadOnly Property Name As String

        Public Sub New(name As String)
            Me.Name = If(name, "")
        End Sub

        ''' <summary>The extension object for a customer: App_HB is its own class (the plug-ins choose by class name).</summary>
        Public Shared Function Create(name As String) As TOPExFunc
            If String.Equals(name, "App_HB", StringComparison.OrdinalIgnoreCase) Then Return New App_HB
            Return New TOPExFunc(name)
        End Function

        ''' <summary>
        ''' Puts "TOPExSubFunc" = "&lt;namespace of the form&gt;.&lt;Name&gt;" (e.g. "PrileRia.App_PRINETO") into
        ''' dictResult; a Name that already has a namespace ("PrileRia.App_X") is put as it is.
        ''' </summary>
        Public Sub RptInitData_After(FClassTypeID As Integer, toolStrip As ToolStrip, para As Object, dictResult As Dictionary) Implements ITOPExFunc.RptInitData_After
            If Name = "" OrElse dictResult Is Nothing Then Return
            Dim form = If(toolStrip Is Nothing, Nothing, toolStrip.FindForm())
            Dim sub_ = If(form Is Nothing OrElse Name.Contains("."), Name, form.GetType().Namespace & "." & Name)
            dictResult("TOPExSubFunc") = sub_
            Log.Write("topex", String.Format("{0}: TOPExSubFunc={1}", FClassTypeID, sub_))
        End Sub

        ''' <summary>The customer's check before a save: this customer adds none, so it passes (logged).</summary>
        Public Function BillCheck_SaveBefore(FClassTypeID As Integer, FInterID As Integer, group As ITOPExFunc.ECheckGroup,
                                             status As ITOPExFunc.ECheckStatus, dict As Dictionary) As Boolean Implements ITOPExFunc.BillCheck_SaveBefore
            Log.Write("topex", String.Format("{0} BillCheck_SaveBefore {1}: ok", FClassTypeID, FInterID))
            Return True
        End Function
    End Class

    ''' <summary>The extension object of customer HB (Rpt28501 opens its own form for it).</summary>
    Public Class App_HB
        Inherits TOPExFunc

        Public Sub New()
            MyBase.New("App_HB")
        End Sub
    End Class

End Namespace
