Imports Autodesk.AutoCAD.ApplicationServices

''' <summary>
''' Length units by the drawing's INSUNITS codes (with the surveyor's chains, links and rods
''' added after them), their names and the factors between them.
''' </summary>
Public Module SupExtUnits

    ''' <summary>The length units, numbered as INSUNITS numbers them.</summary>
    Public Enum UnitEnum
        Undefined = 0
        Inch = 1
        Foot = 2
        Mile = 3
        Millimeter = 4
        Centimeter = 5
        Meter = 6
        Kilometer = 7
        Microinch = 8
        Mil = 9
        Yard = 10
        Angstrom = 11
        Nanometer = 12
        Micron = 13
        Decimeter = 14
        Decameter = 15
        Hectometer = 16
        Gigameter = 17
        AstronomicalUnit = 18
        LightYear = 19
        Parsec = 20
        SurveyFoot = 21
        Chain = 22
        Link = 23
        Rod = 24
    End Enum

    ''' <summary>The same units by plural names.</summary>
    Public Enum UnitTypes
        Undefined = 0
        Inches = 1
        Feet = 2
        Miles = 3
        Millimeters = 4
        Centimeters = 5
        Meters = 6
        Kilometers = 7
        Microinches = 8
        Mils = 9
        Yards = 10
        Angstroms = 11
        Nanometers = 12
        Microns = 13
        Decimeters = 14
        Decameters = 15
        Hectometers = 16
        Gigameters = 17
        AstronomicalUnits = 18
        LightYears = 19
        Parsecs = 20
        SurveyFeet = 21
        Chains = 22
        Links = 23
        Rods = 24
    End Enum

    '   metres in one of each unit, by code (0 for Undefined)
    Private ReadOnly MtrPer() As Double = {0, 0.0254, 0.3048, 1609.344, 0.001, 0.01, 1, 1000, 0.0000000254, 0.0000254, 0.9144,
                                           0.0000000001, 0.000000001, 0.000001, 0.1, 10, 100, 1000000000.0, 149597870700.0,
                                           9460730472580800.0, 3.0856775814913672E+16, 1200 / 3937, 66 * 1200 / 3937, 0.66 * 1200 / 3937, 16.5 * 1200 / 3937}

    '   unit names, by code
    Private ReadOnly UniNam() As String = {"Undefined", "Inches", "Feet", "Miles", "Millimeters", "Centimeters", "Meters", "Kilometers",
                                           "Microinches", "Mils", "Yards", "Angstroms", "Nanometers", "Microns", "Decimeters", "Decameters",
                                           "Hectometers", "Gigameters", "Astronomical Units", "Light Years", "Parsecs", "US Survey Feet",
                                           "Chains", "Links", "Rods"}

    ''' <summary>The codes of the units, in order.</summary>
    Public Function UnitList() As List(Of Integer)
        Return Enumerable.Range(0, UniNam.Length).ToList
    End Function

    ''' <summary>The name of a unit code ("Undefined" for a code that is not one).</summary>
    Public Function UnitName(ByVal UniVal As Integer) As String
        If UniVal < 0 OrElse UniVal >= UniNam.Length Then Return UniNam(0)
        Return UniNam(UniVal)
    End Function

    ''' <summary>The name of the active drawing's insertion units (INSUNITS).</summary>
    Public Function InsUniDes() As String
        Return UnitName(CInt(SupExtDatabase.ActDbs().Insunits))
    End Function

    ''' <summary>
    ''' The factor that turns a length in the source unit into the target unit (-1 for either is
    ''' the active drawing's INSUNITS). 1 when either unit is undefined.
    ''' </summary>
    Public Function UnitScale(ByVal SrcUni As Integer, ByVal TarUni As Integer) As Double
        If SrcUni = -1 Then SrcUni = CInt(SupExtDatabase.ActDbs().Insunits)
        If TarUni = -1 Then TarUni = CInt(SupExtDatabase.ActDbs().Insunits)
        If SrcUni <= 0 OrElse TarUni <= 0 OrElse SrcUni >= MtrPer.Length OrElse TarUni >= MtrPer.Length Then Return 1.0
        If SrcUni = TarUni Then Return 1.0
        Return MtrPer(SrcUni) / MtrPer(TarUni)
    End Function

End Module
