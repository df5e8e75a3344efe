' Stand-in for the host framework's item classes: t_item (the item tree of every item class) and
' t_icitem (materials, of which the process steps are a part).
Imports System.Data.Common

Namespace BFO.Tbl

    ''' <summary>Item class id (t_item.FItemClassID). The process steps are materials (class 4).</summary>
    Public Enum EItemClass
        ItemGroup = 0
        工序 = 4
    End Enum

    Public Class T_Item
        Inherits TblObject

        Public FItemClassID As EItemClass
        Public FItemID As Integer
        Public FNumber As String
        Public FName As String

        Public Sub New(FItemClassID As EItemClass, FItemID As Integer, FNumber As String)
            Me.FItemClassID = FItemClassID
            Me.FItemID = FItemID
            Me.FNumber = FNumber
        End Sub

        ''' <summary>Finds the group node (FDetail=0) of the item class with this FNumber; sets FItemID and FName.</summary>
        Public Function LoadCategory(conn As ADODB.Connection) As Boolean
            Return LoadWhere(conn, "FItemID,FName", "FItemClassID=@p0 and FDetail=0 and FNumber=@p1", CInt(FItemClassID), FNumber)
        End Function
    End Class

    Public Class T_ICItem
        Inherits TblObject

        Public FItemID As Integer
        Public FNumber As String
        Public FName As String
        Public FModel As String
        Public FErpClsID As Integer
        Public FPreDeadLine As Integer
        Public FStdFixFeeRate As Decimal

        ''' <summary>Loads at once when conn is given. loadMore is kept for the callers' form (they pass False).</summary>
        Public Sub New(FItemID As Integer, FNumber As String, FName As String, Optional loadMore As Boolean = False, Optional conn As ADODB.Connection = Nothing)
            Me.FItemID = FItemID
            Me.FNumber = FNumber
            Me.FName = FName
            If conn IsNot Nothing Then LoadOne(conn)
        End Sub

        ''' <summary>By FItemID, else FNumber, else FName.</summary>
        Public Function LoadOne(conn As ADODB.Connection) As Boolean
            Return LoadByFirstKey(conn, "FItemID,FNumber,FName,FModel", "FItemID", "FNumber", "FName")
        End Function
    End Class

End Namespace
