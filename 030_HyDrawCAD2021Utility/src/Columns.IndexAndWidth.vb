Imports System.Xml.Serialization

Partial Public Class Columns
    ''' <summary>
    ''' The column's place in its format (0 for the first), given when the format's columns are set.
    ''' </summary>
    <XmlIgnore()> Public Property Index As Integer

    ''' <summary>
    ''' The width stored for drawings measured in inches (ColWidthIN).
    ''' </summary>
    Public ReadOnly Property Width As Double
        Get
            Return mvrcolWidthIN
        End Get
    End Property
End Class
