''' <summary>
''' Progress of the conversion that runs on a worker thread. The worker reports steps through
''' setValue; the window's polling loop reads Status and getTextInfo, which also moves the
''' ProgressBar attached by InitProgressInfo.
''' </summary>
Public Class DTSProgressInfo
    Private Shared mBar As ProgressBar
    Private Shared mCurrent As DTSProgressInfo
    Private Shared mStatus As ProgressInfoStatus = ProgressInfoStatus.Success
    Private mMin, mMax, mValue As Integer

    Public Shared ReadOnly Property Status() As ProgressInfoStatus
        Get
            Return mStatus
        End Get
    End Property

    '挂接进度条，传入 Nothing 时解除
    Public Shared Sub InitProgressInfo(ByVal bar As ProgressBar)
        mBar = bar
        mCurrent = Nothing
        mStatus = ProgressInfoStatus.Running
    End Sub

    '开始一段新的进度
    Public Shared Function CreateInfo(ByVal min As Integer, ByVal max As Integer) As DTSProgressInfo
        Dim info As New DTSProgressInfo
        info.mMin = min
        info.mMax = max
        info.mValue = min
        mCurrent = info
        mStatus = ProgressInfoStatus.Running
        Return info
    End Function

    Public Sub setValue(ByVal value As Integer)
        mValue = Math.Max(mMin, Math.Min(value, mMax))
        If mValue >= mMax Then mStatus = ProgressInfoStatus.Success
    End Sub

    '返回状态栏文字，并在界面线程上更新进度条
    Public Shared Function getTextInfo(ByVal text As String) As String
        Dim info As DTSProgressInfo = mCurrent
        If info Is Nothing OrElse info.mMax <= info.mMin Then Return text & ",请稍候..."
        If mBar IsNot Nothing Then
            mBar.Minimum = info.mMin
            mBar.Maximum = info.mMax
            mBar.Value = info.mValue
        End If
        Return text & " " & (info.mValue - info.mMin) * 100 \ (info.mMax - info.mMin) & "%,请稍候..."
    End Function
End Class
