' Stand-in for EARTHLib, Google Earth's COM interop library. Google Earth is the host program and
' can't be had here: this keeps the current camera view and reports each view it is set to, one
' line each, on standard output.

Public Class KHViewInfo
    Public Property Longitude As Double
    Public Property Latitude As Double
    Public Property Range As Double
    Public Property Tilt As Double
    Public Property Azimuth As Double
End Class

Public Interface KHInterface
    Function currentView(ByVal terrain As Integer) As KHViewInfo
    Sub setView(ByVal view As KHViewInfo, ByVal terrain As Integer, ByVal speed As Double)
End Interface

Public Class KHInterfaceClass
    Implements KHInterface

    Private ReadOnly m_objView As New KHViewInfo

    Public Function currentView(ByVal terrain As Integer) As KHViewInfo Implements KHInterface.currentView
        Return New KHViewInfo With {.Longitude = m_objView.Longitude, .Latitude = m_objView.Latitude,
            .Range = m_objView.Range, .Tilt = m_objView.Tilt, .Azimuth = m_objView.Azimuth}
    End Function

    Public Sub setView(ByVal view As KHViewInfo, ByVal terrain As Integer, ByVal speed As Double) Implements KHInterface.setView
        m_objView.Longitude = view.Longitude
        m_objView.Latitude = view.Latitude
        m_objView.Range = view.Range
        m_objView.Tilt = view.Tilt
        m_objView.Azimuth = view.Azimuth
        Console.WriteLine(String.Format(Globalization.CultureInfo.InvariantCulture,
            "Google Earth view: longitude {0:F6} latitude {1:F6} range {2:F0} m tilt {3:F1} azimuth {4:F1}",
            view.Longitude, view.Latitude, view.Range, view.Tilt, view.Azimuth))
    End Sub
End Class
