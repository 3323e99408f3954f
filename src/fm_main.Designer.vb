Partial Class fm_main
    Inherits CommonForm

    Friend WithEvents M_Line_F1 As System.Windows.Forms.MenuItem
    Friend WithEvents M_Line_F2 As System.Windows.Forms.MenuItem
    Friend WithEvents M_Line_K4 As System.Windows.Forms.MenuItem
    Friend WithEvents M_Calc_路線計算 As System.Windows.Forms.MenuItem
    Friend WithEvents xl_make_Line_sheet As System.Windows.Forms.MenuItem
    Friend WithEvents M_Line_F3 As System.Windows.Forms.MenuItem
    Friend WithEvents Help_Online As System.Windows.Forms.MenuItem
    Friend WithEvents xl_sima As System.Windows.Forms.MenuItem
    Friend WithEvents xl_sima_In As System.Windows.Forms.MenuItem
    Friend WithEvents xl_sima_Out As System.Windows.Forms.MenuItem
    Friend WithEvents xl_sima_rangeOut As System.Windows.Forms.MenuItem
    Friend WithEvents M_Line_F5 As System.Windows.Forms.MenuItem
    Friend WithEvents xl_J_conv As System.Windows.Forms.MenuItem
    Friend WithEvents xl_Z_conv As System.Windows.Forms.MenuItem
    Friend WithEvents M_Line_F6 As System.Windows.Forms.MenuItem
    Friend WithEvents M_Line_F7 As System.Windows.Forms.MenuItem
    Friend WithEvents xl_J_conv_Range As System.Windows.Forms.MenuItem
    Friend WithEvents RB_最前面表示 As System.Windows.Forms.RadioButton
End Class
