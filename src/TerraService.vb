Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

' Client proxy for the TerraService web service (document/literal SOAP); its address is the
' application setting ZalbeTra_com_terraserver_usa_TerraService.
Namespace com.terraserver_usa

    ''' <summary>
    ''' The binding name and namespace tie this proxy to the service's SOAP binding, and every
    ''' message type below uses the same namespace so the serialized XML elements match what the
    ''' service expects.
    ''' </summary>
    <WebServiceBinding(Name:="TerraServiceSoap", [Namespace]:=TerraService.ServiceNamespace)>
    Public Class TerraService
        Inherits SoapHttpClientProtocol

        Friend Const ServiceNamespace As String = "http://terraserver-usa.com/terraserver/"

        ''' <summary>
        ''' The endpoint address is read from the application settings once, here in the
        ''' constructor, so setting Url afterwards sends all later calls elsewhere.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Me.Url = Global.ZalbeTra.My.MySettings.Default.ZalbeTra_com_terraserver_usa_TerraService
        End Sub

        <SoapDocumentMethod(ServiceNamespace & "GetAreaFromPt", RequestNamespace:=ServiceNamespace, ResponseNamespace:=ServiceNamespace, Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
        Public Function GetAreaFromPt(ByVal center As LonLatPt, ByVal theme As Integer, ByVal scale As Scale, ByVal displayPixWidth As Integer, ByVal displayPixHeight As Integer) As AreaBoundingBox
            ' Invoke serializes the array entries in order as the wrapped request's child
            ' elements, so this order must match the parameter order of the method above, and
            ' results(0) holds the deserialized return element.
            Dim results() As Object = Me.Invoke("GetAreaFromPt", New Object() {center, theme, scale, displayPixWidth, displayPixHeight})
            Return CType(results(0), AreaBoundingBox)
        End Function

        <SoapDocumentMethod(ServiceNamespace & "GetTile", RequestNamespace:=ServiceNamespace, ResponseNamespace:=ServiceNamespace, Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
        Public Function GetTile(ByVal id As TileId) As <XmlElement(DataType:="base64Binary")> Byte()
            ' The response element is declared base64Binary, so the serializer decodes it and the
            ' caller receives the raw tile bytes.
            Dim results() As Object = Me.Invoke("GetTile", New Object() {id})
            Return CType(results(0), Byte())
        End Function
    End Class

    <XmlType([Namespace]:=TerraService.ServiceNamespace)>
    Public Class LonLatPt
        Public Lon As Double
        Public Lat As Double
    End Class

    <XmlType([Namespace]:=TerraService.ServiceNamespace)>
    Public Class UtmPt
    End Class

    ''' <summary>
    ''' Members serialize by name, and their order rises in metres per pixel, so index 4 is
    ''' Scale16m.
    ''' </summary>
    <XmlType([Namespace]:=TerraService.ServiceNamespace)>
    Public Enum Scale
        Scale1m
        Scale2m
        Scale4m
        Scale8m
        Scale16m
        Scale32m
        Scale64m
        Scale128m
        Scale256m
    End Enum

    ''' <summary>
    ''' These five fields together name one tile, and this is the value GetTile sends to fetch it.
    ''' </summary>
    <XmlType([Namespace]:=TerraService.ServiceNamespace)>
    Public Class TileId
        Public Theme As Integer
        Public Scale As Scale
        Public Scene As Integer
        Public X As Integer
        Public Y As Integer
    End Class

    <XmlType([Namespace]:=TerraService.ServiceNamespace)>
    Public Class TileMeta
        Public Id As TileId
    End Class

    <XmlType([Namespace]:=TerraService.ServiceNamespace)>
    Public Class PixelOffset
        Public XOffset As Integer
        Public YOffset As Integer
    End Class

    <XmlType([Namespace]:=TerraService.ServiceNamespace)>
    Public Class AreaCoordinate
        Public TileMeta As TileMeta
        Public Offset As PixelOffset
    End Class

    ''' <summary>
    ''' Each corner pairs the tile it falls in with a pixel offset inside that tile.
    ''' </summary>
    <XmlType([Namespace]:=TerraService.ServiceNamespace)>
    Public Class AreaBoundingBox
        Public NorthWest As AreaCoordinate
        Public NorthEast As AreaCoordinate
        Public SouthWest As AreaCoordinate
    End Class

End Namespace
