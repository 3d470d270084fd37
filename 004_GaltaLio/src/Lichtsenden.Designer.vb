Partial Class Lichtsenden
    Implements System.IDisposable

    Friend WithEvents Lb_abs2 As System.Windows.Forms.Label
    Friend WithEvents Lb_Prozent As System.Windows.Forms.Label
    Friend WithEvents Lb_Prozent2 As System.Windows.Forms.Label
    Friend WithEvents Btn_allean As System.Windows.Forms.Button
    Friend WithEvents Btn_alleaus As System.Windows.Forms.Button
    Friend WithEvents Btn_aufundab As System.Windows.Forms.Button
    Friend WithEvents Btn_16bitaufab As System.Windows.Forms.Button
    Friend WithEvents Btn_Treppe As System.Windows.Forms.Button
    Friend WithEvents Btn_Linien As System.Windows.Forms.Button
    Friend WithEvents Btn_Laola As System.Windows.Forms.Button
    Friend WithEvents Btn_Heartbeat As System.Windows.Forms.Button
    Friend WithEvents Btn_Start As System.Windows.Forms.Button
    Friend WithEvents Button_1 As System.Windows.Forms.Button
    Friend WithEvents Btn_Schrift As System.Windows.Forms.Button
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents Timer2 As System.Windows.Forms.Timer
    Friend WithEvents Timer3 As System.Windows.Forms.Timer
    Private WithEvents jetzt As System.Windows.Forms.Timer
    Friend WithEvents Wheeltimer As System.Windows.Forms.Timer
    Friend WithEvents TB_Universe_ACN As System.Windows.Forms.TextBox
    Friend WithEvents TB_Universe_Art As System.Windows.Forms.TextBox
    Friend WithEvents TB_Subnet_Art As System.Windows.Forms.TextBox
    Friend WithEvents TB_NetSwitch_Art As System.Windows.Forms.TextBox
    Friend WithEvents TB_Priority_ACN As System.Windows.Forms.TextBox
End Class
