' Builds name and number pairs of machines for a step. It either returns only the listed numbers,
' or all machines with the listed ones moved to the front. hasDef is passed ByRef and tells the
' caller whether used machines were put in front.
Imports BFO
Imports BFO.DBUtil
Imports System.Collections.Generic
Imports System.Data.Common

Namespace Tbl
    Public Class T_GxJTEquipment
        Inherits BFO.Tbl.T_GxJTEquipment

        Friend Const C_FTypeID_FJTNumber As Integer = 1 '机台
        Private Const IsUseAux As Boolean = False '是否使用辅助属性来区分分组，目前没有使用，因为还没有确定辅助属性的用处，统一用“机台”，表示一个工序的总“机台”可以用于计算它的利用率

        ''' <summary>
        ''' 根据机台编码获得键值对；注意返回ding键必须只有唯一一条;
        ''' </summary>
        ''' <param name="FJTNumbers">已使用的资源群，一个工序可以有多台机器</param>
        ''' <param name="hasAll">是否返回所有机台</param>
        ''' <param name="hasDef">返回是否已使用过的机台</param>
        ''' <returns></returns>
        Friend Shared Function GetList_KeyValue_By_FJTNumbers(ByVal FJTNumbers As String, ByVal hasAll As Boolean, ByRef hasDef As Boolean) As List(Of BFO.Item(Of String))
            ' A null list with hasAll becomes an empty string, which splits into one empty entry.
            ' Without hasAll the method returns Nothing and leaves hasDef unchanged.
            If FJTNumbers Is Nothing Then
                If hasAll Then
                    FJTNumbers = String.Empty
                Else
                    Return Nothing
                End If
            End If

            Dim strs = FJTNumbers.Split(","c)
            hasDef = False '先假设没有已使用的资源群

            Dim sql As String
            Dim rst As ADODB.Recordset
            Dim list As List(Of BFO.Item(Of String))
            If hasAll Then
                '辅助属性:没有使用“辅助属性”将所有的机台作为分组
                sql = "select FNumber as FJTNumber, FName as FJTName from T_GxJTEquipment order by FNumber"

            Else
                '"已使用机台"，有些机台虽然不是“机台组的机台”，但是已经使用“手工添加”的方式处理入库，也在已使用机台中
                hasDef = True
                '必须的是机台组外已使用的机台放入最前面，就要保证sW必须限定在资源群上使用
                Dim sW As String = InputUtil.StrJoin(strs.Select(Function(s) s.Replace("'", "''")).ToArray(), ","c, "'{0}'")
                sql = String.Format("select FNumber as FJTNumber, FName as FJTName from T_GxJTEquipment where FNumber in ({0}) order by FNumber", sW)

            End If
            rst = GetRecordSet(GetDBConn, sql, False)
            list = New List(Of Item(Of String))(rst.RecordCount)
            While Not rst.EOF
                ' The item's text is the machine name and its value is the machine number; the
                ' reordering below compares against the value.
                list.Add(New BFO.Item(Of String)(rst.Txt(1), rst.Txt(0)))
                rst.MoveNext()
            End While
            DisposeRecordset(rst)

            '将已使用的资源群放在前面
            If hasAll Then
                ' For example, with list "B,A" and all machines A, B, C, defList becomes B,A and
                ' the result is B, A, C. Unknown numbers are skipped, and a repeated number is
                ' moved only once.
                Dim defList = New List(Of Item(Of String))(strs.Length)
                Dim oItem As Item(Of String)
                For Each FsJTNumber In strs
                    For i = 0 To list.Count - 1
                        oItem = list.Item(i)
                        If oItem.Value = FsJTNumber Then
                            list.RemoveAt(i)
                            defList.Add(oItem)
                            Exit For
                        End If
                    Next
                Next
                If defList.Count > 0 Then
                    hasDef = True
                    list.InsertRange(0, defList)
                End If
            End If

            ' An empty result is returned as Nothing, not as an empty list.
            If list.Count = 0 Then
                Return Nothing
            End If
            Return list
        End Function

        ''' <summary>
        ''' SQL text listing every machine's number and name, ordered by number.
        ''' </summary>
        Friend Shared Function GetSQL_Select_FName() As String
            Return "select t1.FNumber,t1.FName from T_GxJTEquipment t1 order by t1.FNumber"
        End Function

    End Class
End Namespace
