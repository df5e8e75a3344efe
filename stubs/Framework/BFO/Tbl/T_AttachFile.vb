' Stand-in for the host framework's attachment table class (table t_attachfile).
Namespace BFO.Tbl

    Public Class T_AttachFile
        Public FID As Integer
        Public FTypeID As Integer
        Public FInterID As Integer
        Public FIndex As Integer
        Public FName As String = ""
        Public FDesc As String = ""
        Public FDate As DateTime
        Public FFile As Byte()

        Public Sub New(FTypeID As Integer, FInterID As Integer, FIndex As Integer)
            Me.FTypeID = FTypeID
            Me.FInterID = FInterID
            Me.FIndex = FIndex
        End Sub

        ''' <summary>The attachments that make up the client skin.</summary>
        Public Class TemplateSkin
            Inherits T_AttachFile
            Public Sub New()
                MyBase.New(1, 0, 0)
            End Sub
        End Class

        ''' <summary>Reads FFile (and the row's fields) by FID.</summary>
        Public Function LoadFile(conn As ADODB.Connection) As Boolean
            Dim dt = conn.ExecuteTable("select FName,FDesc,FDate,FFile from t_attachfile where FID=" & FID)
            If dt.Rows.Count = 0 Then Return False
            Dim r = dt.Rows(0)
            FName = If(IsDBNull(r("FName")), "", r("FName"))
            FDesc = If(IsDBNull(r("FDesc")), "", r("FDesc"))
            If Not IsDBNull(r("FDate")) Then FDate = r("FDate")
            FFile = If(IsDBNull(r("FFile")), Nothing, r("FFile"))
            Return FFile IsNot Nothing
        End Function

        ''' <summary>Stores the file's bytes: updates the row when FID is set, else inserts one.</summary>
        Public Function UploadFile(conn As ADODB.Connection, path As String) As Boolean
            Try
                FFile = IO.File.ReadAllBytes(path)
                If FName = "" Then FName = IO.Path.GetFileName(path)
                FDate = DateTime.Now
                If FID > 0 AndAlso conn.ExecuteNonQuery("update t_attachfile set FName=@p0,FDesc=@p1,FDate=@p2,FFile=@p3 where FID=@p4",
                                                        FName, FDesc, FDate, FFile, FID) > 0 Then Return True
                Insert(conn)
                Return True
            Catch ex As Exception
                Log.Error(ex, "上传失败。")
                Return False
            End Try
        End Function

        ''' <summary>Upserts the row of FTypeID, FInterID and FIndex.</summary>
        Public Sub UploadOne(conn As ADODB.Connection)
            Dim id = conn.ExecuteScalar("select FID from t_attachfile where FTypeID=@p0 and FInterID=@p1 and FIndex=@p2", FTypeID, FInterID, FIndex)
            If id Is Nothing Then
                Insert(conn)
            Else
                FID = id
                conn.ExecuteNonQuery("update t_attachfile set FName=@p0,FDesc=@p1,FDate=@p2 where FID=@p3", FName, FDesc, FDate, FID)
            End If
        End Sub

        Private Sub Insert(conn As ADODB.Connection)
            conn.ExecuteNonQuery("insert into t_attachfile(FTypeID,FInterID,FIndex,FName,FDesc,FDate,FFile) values(@p0,@p1,@p2,@p3,@p4,@p5,@p6)",
                                 FTypeID, FInterID, FIndex, FName, FDesc, FDate, FFile)
            FID = conn.ExecuteScalar("select LAST_INSERT_ID()")
        End Sub
    End Class

    ''' <summary>One column of a list: field, caption, OleDb type code, width, hidden.</summary>
    Public Class T_TblListTitle
        Public FRepFld As String
        Public FRepCap As String
        Public FRepType As Integer
        Public FRepWid As Integer
        Public FRepHide As Integer
        Public FRepIndex As Integer
        Public FRepPage As Integer
        Public FRepSum As Integer
        ''' <summary>Display format of the column (a .NET format string), Nothing for the type's own.</summary>
        Public FRepFormat As String
        ''' <summary>Decimal places of a number column, -1 for as many as the value has.</summary>
        Public FDecPlaces As Integer = -1
        ''' <summary>The right a user needs to see the column ("" for none).</summary>
        Public FRightKey As String = ""

        Public Sub New()
        End Sub

        Public Sub New(FRepFld As String, FRepCap As String, FRepType As Integer, FRepWid As Integer, hide As Boolean, Optional FRepIndex As Integer = 0)
            Me.FRepFld = FRepFld
            Me.FRepCap = FRepCap
            Me.FRepType = FRepType
            Me.FRepWid = FRepWid
            Me.FRepHide = If(hide, 1, 0)
            Me.FRepIndex = FRepIndex
        End Sub

        ''' <summary>The fields of the columns marked for totals (FRepSum=1): the shown ones, the hidden ones
        ''' too when withHidden is True; prefix (e.g. "t1.") goes before each name.</summary>
        Public Shared Function GetColSumFldList(cols As List(Of T_TblListTitle), Optional withHidden As Object = Nothing,
                                                Optional prefix As String = Nothing) As List(Of String)
            Dim ret As New List(Of String)
            If cols Is Nothing Then Return ret
            For Each c In cols
                If c.FRepSum = 1 AndAlso (c.FRepHide = 0 OrElse (withHidden IsNot Nothing AndAlso CBool(withHidden))) Then ret.Add(prefix & c.FRepFld)
            Next
            Return ret
        End Function
    End Class

End Namespace
