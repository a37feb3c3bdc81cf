' Part of the replacement for the Independentsoft.Exchange client library: the search restrictions,
' written as EWS Restriction XML.
Imports System.Xml
Imports System.Xml.Linq

Namespace Independentsoft.Exchange
    ''' <summary>
    ''' Only Prefixed is defined here; the library also offers the other EWS modes, such as
    ''' FullString and Substring.
    ''' </summary>
    Public Enum ContainmentMode
        Prefixed
    End Enum

    ''' <summary>
    ''' Only IgnoreCase is defined here; the library also offers exact and the other EWS comparison
    ''' options.
    ''' </summary>
    Public Enum ContainmentComparison
        IgnoreCase
    End Enum

    ''' <summary>A search restriction; ToString gives its EWS Restriction XML.</summary>
    Public MustInherit Class Restriction
        Friend MustOverride Function ToXml() As XElement

        Public Overrides Function ToString() As String
            Dim xml = ToXml()
            xml.Add(New XAttribute(XNamespace.Xmlns + "t", Service.T))
            Return xml.ToString(SaveOptions.DisableFormatting)
        End Function
    End Class

    Public Class Contains
        Inherits Restriction
        Private ReadOnly path As PropertyPath
        Private ReadOnly value As String
        Private ReadOnly mode As ContainmentMode
        Private ReadOnly comparison As ContainmentComparison

        Public Sub New(path As PropertyPath, value As String, mode As ContainmentMode, comparison As ContainmentComparison)
            Me.path = path
            Me.value = value
            Me.mode = mode
            Me.comparison = comparison
        End Sub

        Friend Overrides Function ToXml() As XElement
            Return New XElement(Service.T + "Contains", New XAttribute("ContainmentMode", mode.ToString()), New XAttribute("ContainmentComparison", comparison.ToString()),
                path.ToXml(), New XElement(Service.T + "Constant", New XAttribute("Value", value)))
        End Function
    End Class

    ''' <summary>Compares a property with a date constant; the element name says how.</summary>
    Public MustInherit Class DateComparison
        Inherits Restriction
        Private ReadOnly path As PropertyPath
        Private ReadOnly value As Date

        Protected Sub New(path As PropertyPath, value As Date)
            Me.path = path
            Me.value = value
        End Sub

        Friend Overrides Function ToXml() As XElement
            Return New XElement(Service.T + [GetType]().Name, path.ToXml(),
                New XElement(Service.T + "FieldURIOrConstant", New XElement(Service.T + "Constant",
                    New XAttribute("Value", XmlConvert.ToString(value.ToUniversalTime(), "yyyy-MM-ddTHH:mm:ssZ")))))
        End Function
    End Class

    Public Class IsGreaterThanOrEqualTo
        Inherits DateComparison

        Public Sub New(path As PropertyPath, value As Date)
            MyBase.New(path, value)
        End Sub
    End Class

    Public Class IsLessThanOrEqualTo
        Inherits DateComparison

        Public Sub New(path As PropertyPath, value As Date)
            MyBase.New(path, value)
        End Sub
    End Class

    Public Class Exists
        Inherits Restriction
        Private ReadOnly path As PropertyPath

        Public Sub New(path As PropertyPath)
            Me.path = path
        End Sub

        Friend Overrides Function ToXml() As XElement
            Return New XElement(Service.T + "Exists", path.ToXml())
        End Function
    End Class

    Public Class [Not]
        Inherits Restriction
        Private ReadOnly restriction As Restriction

        Public Sub New(restriction As Restriction)
            Me.restriction = restriction
        End Sub

        Friend Overrides Function ToXml() As XElement
            Return New XElement(Service.T + "Not", restriction.ToXml())
        End Function
    End Class

    Public Class [And]
        Inherits Restriction
        Private ReadOnly restrictions As IList(Of Restriction)

        Public Sub New(restrictions As IList(Of Restriction))
            Me.restrictions = restrictions
        End Sub

        Friend Overrides Function ToXml() As XElement
            Return New XElement(Service.T + "And", restrictions.Select(Function(r) r.ToXml()))
        End Function
    End Class
End Namespace
