' Stand-in for the RenleTro.Utility library: a bounded blocking queue, a big-endian byte writer,
' hex text of arrays, and SHA-256 of a string.
Imports System.Threading

Namespace RenleTro.Utility

    ''' <summary>
    ''' A bounded FIFO queue shared between threads. WaitDequeue is set while the queue holds items.
    ''' </summary>
    Public Class BlockingQueue(Of T)
        Private ReadOnly mItems As New Queue(Of T)
        Private ReadOnly mCapacity As Integer
        Private ReadOnly mNotEmpty As New ManualResetEvent(False)

        Public Sub New(Capacity As Integer)
            mCapacity = Capacity
        End Sub

        Public ReadOnly Property WaitDequeue As WaitHandle
            Get
                Return mNotEmpty
            End Get
        End Property

        Public ReadOnly Property IsEmpty As Boolean
            Get
                SyncLock mItems
                    Return mItems.Count = 0
                End SyncLock
            End Get
        End Property

        Public ReadOnly Property IsFull As Boolean
            Get
                SyncLock mItems
                    Return mItems.Count >= mCapacity
                End SyncLock
            End Get
        End Property

        Public Function Enqueue(Item As T) As Boolean
            Return Enqueue(Item, Timeout.Infinite)
        End Function

        ''' <summary>
        ''' Waits up to Timeout_ms for room; False when the queue stayed full.
        ''' </summary>
        Public Function Enqueue(Item As T, Timeout_ms As Integer) As Boolean
            Dim sw As Stopwatch = Stopwatch.StartNew()
            SyncLock mItems
                Do While mItems.Count >= mCapacity
                    Dim left As Integer = If(Timeout_ms = Timeout.Infinite, Timeout.Infinite, CInt(Timeout_ms - sw.ElapsedMilliseconds))
                    If Timeout_ms <> Timeout.Infinite AndAlso left <= 0 Then Return False
                    Monitor.Wait(mItems, left)
                Loop
                mItems.Enqueue(Item)
                mNotEmpty.Set()
                Monitor.PulseAll(mItems)
            End SyncLock
            Return True
        End Function

        ''' <summary>
        ''' Takes the oldest item, waiting for one when the queue is empty.
        ''' </summary>
        Public Function Dequeue() As T
            SyncLock mItems
                Do While mItems.Count = 0
                    Monitor.Wait(mItems)
                Loop
                Dim item As T = mItems.Dequeue()
                If mItems.Count = 0 Then mNotEmpty.Reset()
                Monitor.PulseAll(mItems)
                Return item
            End SyncLock
        End Function

        Public Sub Clear()
            SyncLock mItems
                mItems.Clear()
                mNotEmpty.Reset()
                Monitor.PulseAll(mItems)
            End SyncLock
        End Sub
    End Class

    ''' <summary>
    ''' Collects values as big-endian bytes.
    ''' </summary>
    Public Class ByteWriter
        Private ReadOnly mData As New List(Of Byte)

        Public Sub Write(Values As IEnumerable(Of UInt16))
            If Values Is Nothing Then Return
            For Each v In Values
                mData.Add(CByte(v >> 8))
                mData.Add(CByte(v And &HFFUS))
            Next
        End Sub

        Public ReadOnly Property Data As Byte()
            Get
                Return mData.ToArray()
            End Get
        End Property
    End Class

    Public NotInheritable Class ArrayEx

        Private Sub New()
        End Sub

        ''' <summary>
        ''' Prefix, then each element as upper-case hex of its full width, then Suffix.
        ''' </summary>
        Public Shared Function AsString(Values As UInt16(), Suffix As String, Prefix As String) As String
            Return Prefix & String.Concat(Values.Select(Function(v) v.ToString("X4"))) & Suffix
        End Function

        Public Shared Function AsString(Values As Byte(), Suffix As String, Prefix As String) As String
            Return Prefix & String.Concat(Values.Select(Function(v) v.ToString("X2"))) & Suffix
        End Function
    End Class

    Public NotInheritable Class Security

        Private Sub New()
        End Sub

        ''' <summary>
        ''' Lower-case hex of the SHA-256 of the text's UTF-8 bytes.
        ''' </summary>
        Public Shared Function EncryptStringSHA256(Text As String) As String
            Using sha As System.Security.Cryptography.SHA256 = System.Security.Cryptography.SHA256.Create()
                Dim hash() As Byte = sha.ComputeHash(System.Text.Encoding.UTF8.GetBytes(If(Text, "")))
                Return String.Concat(hash.Select(Function(b) b.ToString("x2")))
            End Using
        End Function
    End Class

End Namespace
