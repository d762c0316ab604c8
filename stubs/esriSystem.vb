' Stand-in for the host's ArcObjects library ESRI.ArcGIS.esriSystem (not to be had here): only the
' types and members that LorvoNia, its example and its tests call.
Namespace ESRI.ArcGIS.esriSystem

    Public Enum esriUnits
        esriInches = 1
        esriPoints = 2
        esriFeet = 3
        esriYards = 4
        esriMiles = 5
        esriNauticalMiles = 6
        esriMillimeters = 7
        esriCentimeters = 8
        esriMeters = 9
        esriKilometers = 10
        esriDecimeters = 12
    End Enum

    Public Interface IPropertySet
        ReadOnly Property Count() As Integer
        Function GetProperty(ByVal Name As String) As Object
        Sub SetProperty(ByVal Name As String, ByVal Value As Object)
        Sub RemoveProperty(ByVal Name As String)
        Sub GetAllProperties(ByRef names As Object, ByRef values As Object)
    End Interface

    Public Interface IClone
        Function Clone() As IClone
    End Interface

    Public Interface IObjectCopy
        Function Copy(ByVal pInObject As Object) As Object
    End Interface

    Public Interface ISet
        ReadOnly Property Count() As Integer
        Sub Add(ByVal unk As Object)
        Sub Reset()
        Function [Next]() As Object
    End Interface

    Public Interface IUID
        Property Value() As Object
    End Interface

    Public Interface IUnitConverter
        Function ConvertUnits(ByVal dValue As Double, ByVal inUnits As esriUnits, ByVal outUnits As esriUnits) As Double
    End Interface

    Friend Module CopyHelper
        ''' <summary>Deep copy of a value: an IClone is cloned, an array copied, other values kept as they are.</summary>
        Friend Function CopyValue(ByVal v As Object) As Object
            If TypeOf v Is IClone Then Return CType(v, IClone).Clone()
            If TypeOf v Is Array Then Return CType(v, Array).Clone()
            Return v
        End Function
    End Module

    ''' <summary>Named values in insertion order; names ignore case.</summary>
    Public Class PropertySet
        Implements IPropertySet, IClone

        Private ReadOnly m_Names As New List(Of String)
        Private ReadOnly m_Values As New List(Of Object)

        Public ReadOnly Property Count() As Integer Implements IPropertySet.Count
            Get
                Return m_Names.Count
            End Get
        End Property

        Private Function IndexOf(ByVal Name As String) As Integer
            Return m_Names.FindIndex(Function(n) String.Equals(n, Name, StringComparison.OrdinalIgnoreCase))
        End Function

        ''' <summary>Raises a COMException when no property has that name.</summary>
        Public Function GetProperty(ByVal Name As String) As Object Implements IPropertySet.GetProperty
            Dim i As Integer = IndexOf(Name)
            If i < 0 Then Throw New System.Runtime.InteropServices.COMException("Property not found: " & Name)
            Return m_Values(i)
        End Function

        ''' <summary>Replaces the value of a present name in place, otherwise adds the name at the end.</summary>
        Public Sub SetProperty(ByVal Name As String, ByVal Value As Object) Implements IPropertySet.SetProperty
            Dim i As Integer = IndexOf(Name)
            If i < 0 Then m_Names.Add(Name) : m_Values.Add(Value) Else m_Values(i) = Value
        End Sub

        Public Sub RemoveProperty(ByVal Name As String) Implements IPropertySet.RemoveProperty
            Dim i As Integer = IndexOf(Name)
            If i >= 0 Then m_Names.RemoveAt(i) : m_Values.RemoveAt(i)
        End Sub

        ''' <summary>Two parallel Object arrays (empty for an empty set) in insertion order.</summary>
        Public Sub GetAllProperties(ByRef names As Object, ByRef values As Object) Implements IPropertySet.GetAllProperties
            names = m_Names.Cast(Of Object)().ToArray()
            values = m_Values.ToArray()
        End Sub

        ''' <summary>Deep copy: values that are IClone (nested sets, symbols) are cloned too.</summary>
        Public Function Clone() As IClone Implements IClone.Clone
            Dim c As New PropertySet
            For i As Integer = 0 To Count - 1
                c.SetProperty(m_Names(i), CopyValue(m_Values(i)))
            Next
            Return c
        End Function
    End Class

    Public Class PropertySetClass
        Inherits PropertySet
    End Class

    Public Class ObjectCopy
        Implements IObjectCopy

        Public Function Copy(ByVal pInObject As Object) As Object Implements IObjectCopy.Copy
            Return CopyValue(pInObject)
        End Function
    End Class

    Public Class ObjectCopyClass
        Inherits ObjectCopy
    End Class

    Public Class UID
        Implements IUID

        Public Property Value() As Object Implements IUID.Value
    End Class

    ''' <summary>Converts between linear units; decimal degrees and unknown units leave the value unchanged.</summary>
    Public Class UnitConverter
        Implements IUnitConverter

        Private Shared ReadOnly MetersPer As New Dictionary(Of esriUnits, Double) From {
            {esriUnits.esriInches, 0.0254}, {esriUnits.esriPoints, 0.0254 / 72}, {esriUnits.esriFeet, 0.3048},
            {esriUnits.esriYards, 0.9144}, {esriUnits.esriMiles, 1609.344}, {esriUnits.esriNauticalMiles, 1852},
            {esriUnits.esriMillimeters, 0.001}, {esriUnits.esriCentimeters, 0.01}, {esriUnits.esriMeters, 1},
            {esriUnits.esriKilometers, 1000}, {esriUnits.esriDecimeters, 0.1}}

        Public Function ConvertUnits(ByVal dValue As Double, ByVal inUnits As esriUnits, ByVal outUnits As esriUnits) As Double Implements IUnitConverter.ConvertUnits
            If Not MetersPer.ContainsKey(inUnits) OrElse Not MetersPer.ContainsKey(outUnits) Then Return dValue
            Return dValue * MetersPer(inUnits) / MetersPer(outUnits)
        End Function
    End Class

    Public Class [Set]
        Implements ISet

        Private ReadOnly m_Items As New List(Of Object)
        Private m_Pos As Integer

        Public ReadOnly Property Count() As Integer Implements ISet.Count
            Get
                Return m_Items.Count
            End Get
        End Property

        Public Sub Add(ByVal unk As Object) Implements ISet.Add
            m_Items.Add(unk)
        End Sub

        Public Sub Reset() Implements ISet.Reset
            m_Pos = 0
        End Sub

        ''' <summary>The next object, or Nothing past the end.</summary>
        Public Function [Next]() As Object Implements ISet.Next
            If m_Pos >= m_Items.Count Then Return Nothing
            m_Pos += 1
            Return m_Items(m_Pos - 1)
        End Function
    End Class

End Namespace
