''' <summary>
''' The place of an AppSettings property within its category, as AppSettings declares it.
''' </summary>
<AttributeUsage(AttributeTargets.Property)>
Public Class PropertyOrderAttribute
    Inherits Attribute

    Public ReadOnly Property Order As Integer

    Public Sub New(ByVal order As Integer)
        Me.Order = order
    End Sub
End Class
