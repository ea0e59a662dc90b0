Partial Class ControlPanel
    Inherits System.Windows.Forms.Form

    Friend WithEvents EnlargedReducedYComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents ScalingFactorYDoubleTextBox As CALVATRA.DoubleTextBox
    Friend WithEvents TimesYLabel As System.Windows.Forms.Label
    Friend WithEvents EdgeLinkLabel As System.Windows.Forms.LinkLabel
    Friend WithEvents StrobeDelayNumericUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents EdgeCaptionLabel As System.Windows.Forms.Label
    Friend WithEvents StrobeDelayLabel As System.Windows.Forms.Label
    Friend WithEvents PreTriggerCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents Bits16RadioButton As System.Windows.Forms.RadioButton
End Class
