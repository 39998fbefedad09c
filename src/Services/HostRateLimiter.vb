' Spaces out transfers per host: each host name, compared case-insensitively, gets a slot holding
' a single-permit semaphore and the earliest stopwatch time at which its next transfer may start.
' WaitTurnAsync queues callers for the same host on that semaphore, sleeps until the slot's time,
' and then moves the time forward by the interval. Callers for one host therefore start at least
' the interval apart, and different hosts never wait on each other.
Imports System.Collections.Concurrent
Imports System.Threading

Namespace Services

''' <summary>
''' ホスト（ドメイン）単位の転送間隔を制御する
''' </summary>
Public NotInheritable Class HostRateLimiter
    Implements IDisposable

    Private NotInheritable Class HostSlot

        Public ReadOnly Gate As New SemaphoreSlim(1, 1)
        Public NextAllowedMs As Long = 0

    End Class

    Private ReadOnly _hostSlots As New ConcurrentDictionary(Of String, HostSlot)(StringComparer.OrdinalIgnoreCase)
    Private ReadOnly _clock As Stopwatch = Stopwatch.StartNew()
    Private _disposed As Boolean

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not _disposed Then
            _disposed = True
            For Each pair In _hostSlots
                Try
                    pair.Value.Gate.Dispose()
                Catch
                End Try
            Next
            _hostSlots.Clear()
        End If
    End Sub

    ''' <summary>
    ''' 転送の許可を待つ
    ''' </summary>
    Public Async Function WaitTurnAsync(host As String, intervalMs As Integer,
                                        cancellationToken As CancellationToken) As Task
        If _disposed OrElse intervalMs <= 0 OrElse String.IsNullOrWhiteSpace(host) Then
            Return
        End If

        Dim slot = _hostSlots.GetOrAdd(host, Function(k) New HostSlot())
        Await slot.Gate.WaitAsync(cancellationToken).ConfigureAwait(False)
        Try
            Dim nowMs = _clock.ElapsedMilliseconds
            Dim waitMs = slot.NextAllowedMs - nowMs
            If waitMs > 0 Then
                Await Task.Delay(CInt(Math.Min(waitMs, Integer.MaxValue)), cancellationToken).ConfigureAwait(False)
            End If
            ' The next time is read after the delay, so a caller released at 1200 ms with interval
            ' 500 sets 1700. If the delay is cancelled, this line is skipped and the slot time
            ' stays unchanged.
            slot.NextAllowedMs = _clock.ElapsedMilliseconds + intervalMs
        Finally
            slot.Gate.Release()
        End Try

    End Function

End Class

End Namespace
