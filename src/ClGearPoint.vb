''' <summary>
''' One point of a gear contour in mm, x and y.
''' </summary>
Friend Class ClGearPoint
    Public x As Double
    Public y As Double

    ''' <summary>
    ''' Sets the point from a two-element array (x, y).
    ''' </summary>
    Public WriteOnly Property PointK As Object
        Set(ByVal value As Object)
            x = value(0)
            y = value(1)
        End Set
    End Property
End Class
