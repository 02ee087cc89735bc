' Contract for a hot-spot region that hit-tests a point and saves or loads itself as XML.
Imports System.Drawing

Public Interface HotSpotShape
    Function ContainsPoint(ByVal point As PointF) As Boolean
    Sub Save(ByRef xWriter As System.Xml.XmlWriter)
    Sub Load(ByVal srData As System.Xml.XmlReader)
End Interface
