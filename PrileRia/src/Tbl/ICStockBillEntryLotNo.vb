' Loads one lot-number row by FID or by FTxt2. It keeps the connection used so it can open the
' matching flow card on demand.
Imports ADODB
Imports BFO.DBUtil

Namespace Tbl
    Public Class ICStockBillEntryLotNo
        Inherits BFO.Tbl.ICStockBillEntryLotNo

        Friend isValid As Boolean
        Private oConn As ADODB.Connection
        Private _bill99 As ICMakeFlow

        ''' <summary>
        ''' The row is looked up only when a connection is passed. Otherwise only FTxt2 is set.
        ''' </summary>
        Public Sub New(ByVal FTxt2 As String, Optional ByVal load As ADODB.Connection = Nothing)
            Me.FTxt2 = FTxt2
            If load IsNot Nothing Then
                Me.LoadOne(load)
            End If
        End Sub

        Friend Function LoadOne(ByVal oConn As ADODB.Connection) As Boolean
            ' The connection is stored even when the lookup fails, because Bill99 uses it later.
            Me.oConn = oConn
            Dim sWhere As String
            ' A positive FID takes precedence over FTxt2. With neither, the method returns False
            ' without a query.
            If Me.FID > 0 Then
                sWhere = String.Format("FID ={0}", FID)
            ElseIf Not String.IsNullOrEmpty(FTxt2) Then
                sWhere = String.Format("FTxt2 ='{0}'", FTxt2.Replace("'", "''"))
            Else
                Return False
            End If
            Dim sql As String = "select FID,FInterID,FEntryID,FItemID from ICStockBillEntryLotNo where " & sWhere
            Using rst = oConn.ExecuteReader(sql, True)
                If rst.Read Then
                    FID = IntD(rst, 0, 0)
                    FInterID = IntD(rst, 1, 0)
                    FEntryID = IntD(rst, 2, 0)
                    FItemID = IntD(rst, 3, 0)
                    ' isValid is only set here, and only to True. A failed load leaves it as it
                    ' was.
                    Me.isValid = True
                    Return True
                End If
            End Using
            Return False
        End Function

        Friend ReadOnly Property Bill99 As ICMakeFlow
            Get
                ' Built on first access from the FInterID at that moment and then cached. Later
                ' changes to FInterID do not reach it.
                If _bill99 Is Nothing Then
                    _bill99 = New ICMakeFlow(Me.FInterID, Me.oConn)
                End If
                Return _bill99
            End Get
        End Property

    End Class
End Namespace
