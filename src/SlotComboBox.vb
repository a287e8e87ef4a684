''' <summary>
''' The list of slots; its ComboBox1 is filled by the condition control that holds it, 0 = all slots.
''' </summary>
Public Class SlotComboBox
End Class
