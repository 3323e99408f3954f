Partial Class 路線計算
    Inherits CommonForm

#Region " Windows フォーム デザイナで生成されたコード "

    Friend WithEvents Tb_StenLen As System.Windows.Forms.TextBox
    Friend WithEvents Lb_測点間距離 As System.Windows.Forms.Label
    Friend WithEvents Lb_ｲｺｰﾙ As System.Windows.Forms.Label
    Friend WithEvents Cb_StSten As System.Windows.Forms.ComboBox
    Friend WithEvents Cb_EdSten As System.Windows.Forms.ComboBox
    Friend WithEvents Gp_CadOut As System.Windows.Forms.GroupBox
    Friend WithEvents Rb_横断 As System.Windows.Forms.RadioButton
    Friend WithEvents Gp_平面 As System.Windows.Forms.GroupBox
    Friend WithEvents Bt_H右 As System.Windows.Forms.Button
    Friend WithEvents Bt_H左 As System.Windows.Forms.Button
    Friend WithEvents Bt_Hｾﾝﾀｰ As System.Windows.Forms.Button
    Friend WithEvents Gp_縦断 As System.Windows.Forms.GroupBox
    Friend WithEvents Bt_J右 As System.Windows.Forms.Button
    Friend WithEvents Bt_Jｾﾝﾀｰ As System.Windows.Forms.Button
    Friend WithEvents Bt_J左 As System.Windows.Forms.Button
    Friend WithEvents Bt_横断出力 As System.Windows.Forms.Button
    Friend WithEvents Gp_横断 As System.Windows.Forms.GroupBox
    Friend WithEvents Cb_横断測点 As System.Windows.Forms.ComboBox
    Friend WithEvents Gp_出力ｼｰﾄ名 As System.Windows.Forms.GroupBox
    Friend WithEvents Lb_mmsg As System.Windows.Forms.Label
    Friend WithEvents Lb_msg_Sft As System.Windows.Forms.Label
    Friend WithEvents Bt_H任意 As System.Windows.Forms.Button
    Friend WithEvents Rb_座標位置 As System.Windows.Forms.RadioButton
    Friend WithEvents Rb_ｸﾘｯｸ位置 As System.Windows.Forms.RadioButton
    Friend WithEvents Gp_出力位置 As System.Windows.Forms.GroupBox
    Friend WithEvents Gb_出力測点設定 As System.Windows.Forms.GroupBox
    Friend WithEvents Rb_線形No測点 As System.Windows.Forms.RadioButton
    Friend WithEvents Rb_No測点優先 As System.Windows.Forms.RadioButton
    Friend WithEvents Rb_線形測点優先 As System.Windows.Forms.RadioButton
    Friend WithEvents Gp_ｴｸｾﾙ出力 As System.Windows.Forms.GroupBox
    Friend WithEvents Bt_幅員勾配 As System.Windows.Forms.Button
    Friend WithEvents Gb_CAD出力 As System.Windows.Forms.GroupBox
    Friend WithEvents Gb_出力位置 As System.Windows.Forms.GroupBox
    Friend WithEvents Rb_IP座標位置 As System.Windows.Forms.RadioButton
    Friend WithEvents Rb_IPｸﾘｯｸ位置 As System.Windows.Forms.RadioButton
    Friend WithEvents Bt_IP出力 As System.Windows.Forms.Button
    Friend WithEvents Gp_ｼﾌﾄ As System.Windows.Forms.GroupBox
    Friend WithEvents Cb_ｼﾌﾄ As System.Windows.Forms.ComboBox
    Friend WithEvents Bt_EndNew As System.Windows.Forms.Button
    Friend WithEvents Bt_EndCancel As System.Windows.Forms.Button
    Friend WithEvents Bt_EndUsing As System.Windows.Forms.Button
    Friend WithEvents Bt_IPGet As System.Windows.Forms.Button
    Friend WithEvents Bt_EndNun As System.Windows.Forms.Button
    Friend WithEvents Gp_曲線部 As System.Windows.Forms.GroupBox
    Friend WithEvents Rb_直線 As System.Windows.Forms.RadioButton
    Friend WithEvents Rb_単曲線 As System.Windows.Forms.RadioButton
    Friend WithEvents Lb_曲線部 As System.Windows.Forms.Label
    Friend WithEvents BrakeGrid As System.Windows.Forms.DataGridView
    Friend WithEvents Gp_距離関係 As System.Windows.Forms.GroupBox
    Friend WithEvents Gp_測点間距離 As System.Windows.Forms.GroupBox
    Friend WithEvents Gp_CAD操作 As System.Windows.Forms.GroupBox
    Friend WithEvents Lb_任意測点 As System.Windows.Forms.Label
    Friend WithEvents Lb_ﾌﾞﾚｰｷ As System.Windows.Forms.Label
#End Region

    Friend WithEvents Bt_SKGet As System.Windows.Forms.Button
    Friend WithEvents cad_get As zwDrawCAD.Tool
End Class
