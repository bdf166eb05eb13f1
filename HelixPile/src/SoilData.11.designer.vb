Partial Class SoilData
    Inherits System.Windows.Forms.Form

    Friend WithEvents HeaderLabel2 As Label
    Friend WithEvents AngleTextBox As TextBox
    Friend WithEvents FrcvLabel As Label
    Friend WithEvents DensityLabel As Label
    Friend WithEvents MoistureLabel As Label
    Friend WithEvents MoistureBox As TextBox
    Friend WithEvents ETextBox As TextBox
    Friend WithEvents ErTextBox As TextBox
    Friend WithEvents ElectricalLabel As Label
    Friend WithEvents RateLabel As Label
    Friend WithEvents ScaleLabel As Label
    Friend WithEvents ModelCombo As ListBox
    Friend WithEvents SampleLabel As Label
    Friend WithEvents NsptTextBox As TextBox
    Friend WithEvents SptLabel As Label
    Friend WithEvents PorosityLabel As Label
    Friend WithEvents WidthLabel As Label
    Friend WithEvents QcBox As TextBox
    Friend WithEvents QsBox As TextBox
    Friend WithEvents QnkBox As TextBox
    Friend WithEvents QcLabel As Label
    Friend WithEvents DepthLabel As Label
    Friend WithEvents ConfirmButton As Button
    Friend WithEvents KyBox As TextBox
    Friend WithEvents KxBox As TextBox
    Friend WithEvents AtmValueBox As TextBox
    Friend WithEvents PrefLabel As Label
    Friend WithEvents VurBox As TextBox
    Friend WithEvents SampleGroup As GroupBox
    Friend WithEvents InfoLabelOne2 As Label
    Friend WithEvents InfoLabelTwo2 As Label
    Friend WithEvents InfoLabelThree As Label
    Friend WithEvents InfoLabelFour As Label
    Friend WithEvents E50Box As TextBox
    Friend WithEvents KReeseTextBox As TextBox
    Friend WithEvents StatusLabelOne As Label
    Friend WithEvents StatusLabelTwo As Label
    Friend WithEvents StatusLabelThree As Label
    Friend WithEvents StatusLabelFour As Label
    Friend WithEvents FooterLabel2 As Label
End Class
