'账簿窗口的基类窗体
Public Class frmCommon

End Class
