' Stand-in for the host framework's running-number class (table T_CommonNextID): one counter per
' class type, prefix and minor key.
Namespace BFO.Tbl

    Public Class T_CommonNextID
        Inherits TblObject

        ''' <summary>Gives the first number of a counter that does not exist yet (newMinor True).</summary>
        Public Delegate Function BuildNextID(newMinor As Boolean) As Integer

        Public FClassTypeID As Integer
        Public FCodePrefix As String
        Public FCodeMinor As String

        Public Sub New(FClassTypeID As Integer, FCodePrefix As String, FCodeMinor As String)
            Me.FClassTypeID = FClassTypeID
            Me.FCodePrefix = If(FCodePrefix, "")
            Me.FCodeMinor = If(FCodeMinor, "")
        End Sub

        ''' <summary>
        ''' Takes the next number of the counter and moves it on by one. A new counter starts at
        ''' the number buildNew gives (1 when buildNew is Nothing).
        ''' </summary>
        Public Function GetNextID(conn As ADODB.Connection, buildNew As BuildNextID) As Integer
            Dim where = " where FClassTypeID=@p0 and FCodePrefix=@p1 and FCodeMinor=@p2"
            If conn.ExecuteNonQuery("update " & TableName & " set FNextID=FNextID+1" & where, FClassTypeID, FCodePrefix, FCodeMinor) > 0 Then
                Return InputUtil.ToInt(conn.ExecuteScalar("select FNextID-1 from " & TableName & where, FClassTypeID, FCodePrefix, FCodeMinor))
            End If
            Dim first = If(buildNew Is Nothing, 1, buildNew(True))
            conn.ExecuteNonQuery("insert into " & TableName & "(FClassTypeID,FCodePrefix,FCodeMinor,FNextID) values(@p0,@p1,@p2,@p3)",
                                 FClassTypeID, FCodePrefix, FCodeMinor, first + 1)
            Return first
        End Function
    End Class

End Namespace
