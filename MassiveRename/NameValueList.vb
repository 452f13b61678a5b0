''' <summary>
''' A name shown in a drop-down and the value it stands for.
''' </summary>
Public Class NameValue
    Public Property Name As String
    Public Property Value As Object

    Public Sub New(ByVal name As String, ByVal value As Object)
        Me.Name = name
        Me.Value = value
    End Sub
End Class

''' <summary>
''' The items of a drop-down, bound so that it shows the names and SelectedValue gives the value.
''' </summary>
Public Class NameValueList
    Inherits List(Of NameValue)

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Reads the items from a text such as "No mask|Include". With valuesInText each item is
    ''' "name=value"; without, the value is the item's index.
    ''' </summary>
    Public Sub New(ByVal text As String, ByVal valuesInText As Boolean)
        For Each item As String In text.Split("|"c)
            If valuesInText Then
                Dim pair As String() = item.Split("="c)
                Add(New NameValue(pair(0), pair(1)))
            Else
                Add(New NameValue(item, Count))
            End If
        Next
    End Sub

    Public Sub SetDataSourceOf(ByVal comboBox As ComboBox)
        ' The members are set before the data source, so that SelectedValue is a value as soon as
        ' the first item is selected.
        comboBox.DisplayMember = "Name"
        comboBox.ValueMember = "Value"
        comboBox.DataSource = Me
    End Sub
End Class
