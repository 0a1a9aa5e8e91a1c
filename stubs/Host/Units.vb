' Stand-in for the host's SDK: units, length conversion and the reports handed to the host.

Imports Belritro.Simplebim.Developer.Core.Units

Namespace Belritro.Simplebim.Developer.Core.Units

    Public Enum DimensionalUnitName
        Meter
        Centimeter
        Millimeter
        Foot
        Inch
        Yard
    End Enum

    Public Enum PowerUnitName
        Undefined
        Watt
        Kilowatt
    End Enum

    Public Enum TemperatureUnitName
        Kelvin
        Celsius
        Fahrenheit
    End Enum

    Public Enum TimeUnitName
        Second
    End Enum

    Public MustInherit Class UnitBase(Of TName)
        Protected Sub New(unitName As TName)
            Me.UnitName = unitName
        End Sub

        Public ReadOnly Property UnitName As TName
    End Class

    Public Class LengthUnit
        Inherits UnitBase(Of DimensionalUnitName)

        Public Sub New(unitName As DimensionalUnitName)
            MyBase.New(unitName)
        End Sub
    End Class

    Public Class VolumeUnit
        Inherits UnitBase(Of DimensionalUnitName)

        Public Sub New(unitName As DimensionalUnitName)
            MyBase.New(unitName)
        End Sub
    End Class

    Public Class PowerUnit
        Inherits UnitBase(Of PowerUnitName)

        Public Sub New(unitName As PowerUnitName)
            MyBase.New(unitName)
        End Sub
    End Class

    Public Class TemperatureUnit
        Inherits UnitBase(Of TemperatureUnitName)

        Public Sub New(unitName As TemperatureUnitName)
            MyBase.New(unitName)
        End Sub
    End Class

    Public Class TimeUnit
        Inherits UnitBase(Of TimeUnitName)

        Public Sub New(unitName As TimeUnitName)
            MyBase.New(unitName)
        End Sub
    End Class

    Public Class VolumetricFlowrateUnit
        Public Sub New(volumeUnit As VolumeUnit, timeUnit As TimeUnit)
            Me.VolumeUnit = volumeUnit
            Me.TimeUnit = timeUnit
        End Sub

        Public ReadOnly Property VolumeUnit As VolumeUnit
        Public ReadOnly Property TimeUnit As TimeUnit
    End Class

    ''' <summary>
    ''' A model's units; the length unit is meter unless set.
    ''' </summary>
    Public Class ModelUnits
        Public Property LengthUnit As New LengthUnit(DimensionalUnitName.Meter)
    End Class

End Namespace

Namespace Belritro.Simplebim.Developer.Core.Application

    Public Module UnitUtility
        Public Function CanConvertMeasureValue(fromUnit As LengthUnit, toUnit As LengthUnit) As Boolean
            Return fromUnit IsNot Nothing AndAlso toUnit IsNot Nothing
        End Function

        Public Function ConvertMeasureValue(value As Double, fromUnit As LengthUnit, toUnit As LengthUnit) As Double
            Return value * MetersPerUnit(fromUnit.UnitName) / MetersPerUnit(toUnit.UnitName)
        End Function

        Private Function MetersPerUnit(unitName As DimensionalUnitName) As Double
            Select Case unitName
                Case DimensionalUnitName.Centimeter
                    Return 0.01
                Case DimensionalUnitName.Millimeter
                    Return 0.001
                Case DimensionalUnitName.Foot
                    Return 0.3048
                Case DimensionalUnitName.Inch
                    Return 0.0254
                Case DimensionalUnitName.Yard
                    Return 0.9144
                Case Else
                    Return 1
            End Select
        End Function
    End Module

    ''' <summary>
    ''' Reports from the add-on; the host handles Reported to show them.
    ''' </summary>
    Public Module HostReports
        Public Event Reported(severity As String, message As String)

        Public Sub ReportWarning(message As String)
            RaiseEvent Reported("Warning", message)
        End Sub

        Public Sub ReportError(message As String)
            RaiseEvent Reported("Error", message)
        End Sub

        Public Sub ReportInformation(message As String)
            RaiseEvent Reported("Information", message)
        End Sub
    End Module

End Namespace
