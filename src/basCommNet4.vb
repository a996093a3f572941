' Holds a wait that keeps the UI responsive and a URL decode that falls back to its input.
Option Strict Off
Option Explicit On

Module basCommNet4

    ''' <summary>
    '''  sleep処理（ループ＋DoEventsで待つ）
    ''' </summary>
    Public Sub pSleepDoEvents(ByVal mSec As Long)
        Dim i As Long

        ' Waits in 10 ms slices, rounding up: 25 runs i = 0, 10, 20, so 30 ms; zero or less skips
        ' the wait.
        For i = 0 To mSec - 1 Step 10
            System.Threading.Thread.Sleep(10)
            System.Windows.Forms.Application.DoEvents()
        Next i

    End Sub

    ''' <summary>
    '''  URLデコード処理
    ''' </summary>
    Public Function pURLDecode(ByVal strIn As String) As String

        ' The input is returned unchanged if decoding throws.
        pURLDecode = strIn
        Try
            pURLDecode = System.Net.WebUtility.UrlDecode(strIn)
        Catch ex As System.Exception
            ' error無視
        End Try

    End Function

End Module
