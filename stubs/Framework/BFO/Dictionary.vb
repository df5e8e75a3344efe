' Stand-in for the host framework's Dictionary: a row of named values, keys without case, a
' missing key reads as Nothing (or ""/0 through the typed readers).
Namespace BFO

    Public Class Dictionary
        Inherits Collections.Generic.Dictionary(Of String, Object)

        Public Sub New()
            MyBase.New(StringComparer.OrdinalIgnoreCase)
        End Sub

        Public Sub New(capacity As Integer)
            MyBase.New(capacity, StringComparer.OrdinalIgnoreCase)
        End Sub

        ''' <summary>
        ''' The base Dictionary indexer throws KeyNotFoundException for a missing key and
        ''' ArgumentNullException for a Nothing key. This getter returns Nothing in both cases. The
        ''' setter still uses the base, so a Nothing key there throws.
        ''' </summary>
        Default Public Shadows Property Item(key As String) As Object
            Get
                Dim v As Object = Nothing
                If key IsNot Nothing Then TryGetValue(key, v)
                Return v
            End Get
            Set(value As Object)
                MyBase.Item(key) = value
            End Set
        End Property

        ''' <summary>Adds or replaces.</summary>
        Public Shadows Sub Add(key As String, value As Object)
            ' The base Add would throw ArgumentException on a duplicate key. Going through the
            ' base indexer avoids that, but a Nothing key still throws ArgumentNullException.
            MyBase.Item(key) = value
        End Sub

        Public Function Lookup(key As String) As Boolean
            Return key IsNot Nothing AndAlso ContainsKey(key)
        End Function

        Public Function Lookup(key As String, ByRef value As Object) As Boolean
            If key Is Nothing Then Return False
            Return TryGetValue(key, value)
        End Function

        Public Function Txt(key As String) As String
            Dim v = Item(key)
            If v Is Nothing OrElse TypeOf v Is DBNull Then Return ""
            If TypeOf v Is DateTime Then Return CDate(v).ToString("yyyy-MM-dd HH:mm:ss")
            Return CStr(v)
        End Function

        Public Function Int(key As String) As Integer
            Return InputUtil.ToInt(Item(key))
        End Function

        Public Function Dbl(key As String) As Double
            Return InputUtil.ToDbl(Item(key))
        End Function

        Public Function Bool(key As String) As Boolean
            Dim v = Item(key)
            If v Is Nothing OrElse TypeOf v Is DBNull Then Return False
            If TypeOf v Is Boolean Then Return v
            Dim s = CStr(v).Trim
            Return s.Equals("true", StringComparison.OrdinalIgnoreCase) OrElse Val(s) <> 0
        End Function

        Public Function DateD(key As String) As DateTime
            Dim v = Item(key)
            If v Is Nothing OrElse TypeOf v Is DBNull OrElse Not IsDate(v) Then Return DateTime.MinValue
            Return CDate(v)
        End Function

        ''' <summary>The value under the key, as it is (its callers read .ToString of a field of a row).</summary>
        Public Function Dict(key As String) As Object
            Return Item(key)
        End Function

        ''' <summary>Copies every pair into another dictionary.</summary>
        Public Shadows Sub CopyTo(target As Dictionary)
            For Each kv In Me
                target(kv.Key) = kv.Value
            Next
        End Sub
    End Class

    ''' <summary>A list whose indexer starts at 1, as the host's is; List is the same items from 0.</summary>
    Public Class Vector
        Implements IEnumerable

        Public ReadOnly List As New List(Of Object)

        Public Sub New()
        End Sub

        Public Sub New(capacity As Integer)
            List.Capacity = Math.Max(capacity, 0)
        End Sub

        Default Public Property Item(index As Integer) As Object
            Get
                Return List(index - 1)
            End Get
            Set(value As Object)
                List(index - 1) = value
            End Set
        End Property

        Public Sub Add(value As Object)
            List.Add(value)
        End Sub

        Public Function UBound() As Integer
            Return List.Count
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property

        Public Sub Clear()
            List.Clear()
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return List.GetEnumerator()
        End Function
    End Class

End Namespace
