' Reads a settings row from GALCRT.ARYSFT once, in the constructor, and holds the clerk, county,
' circuit number and three Y/N flags as in-memory properties that are never written back.
' GetCircuitText turns the held circuit number into an uppercase ordinal word.
' GetAppellateDistrict uses the same number to look up a district in GALIMG.IMGAPDIST. Both
' methods read propCircuit at call time, so assigning Circuit first changes their result, and both
' fall back to "COOK".
Option Strict On
Option Explicit On
Imports OBVOTIX.Connection

Public Class IMGARYSFT

    Private propCountyName As String
    Private propCircuit As Integer
    Private propCircuitClerk As String
    ''' <summary>
    ''' The constructor sets these three flags True only when their column held exactly "Y"; any
    ''' other value, including blanks, gives False.
    ''' </summary>
    Private propActiveWarrant As Boolean
    Private propOPAddress As Boolean
    Private propViewAddress As Boolean

    '**************
    '* Properties
    '**************
    Public Property CircuitClerk() As String
        Get
            CircuitClerk = propCircuitClerk
        End Get

        Set(ByVal Value As String)
            propCircuitClerk = Value
        End Set
    End Property

    Public Property CountyName() As String
        Get
            CountyName = propCountyName
        End Get

        Set(ByVal Value As String)
            propCountyName = Value
        End Set
    End Property

    Public Property Circuit() As Integer
        Get
            Circuit = propCircuit
        End Get

        Set(ByVal Value As Integer)
            propCircuit = Value
        End Set
    End Property

    Public Property ViewActiveWarrant() As Boolean
        Get
            ViewActiveWarrant = propActiveWarrant
        End Get
        Set(ByVal Value As Boolean)
            propActiveWarrant = Value
        End Set
    End Property


    Public Property ViewOPAddress() As Boolean
        Get
            ViewOPAddress = propOPAddress
        End Get

        Set(ByVal Value As Boolean)
            propOPAddress = Value
        End Set
    End Property

    Public Property ViewAddress() As Boolean
        Get
            ViewAddress = propViewAddress
        End Get

        Set(ByVal Value As Boolean)
            propViewAddress = Value
        End Set
    End Property
    '*********************************************************************************
    '*  Purpose: Returns the Circuit in text form
    '*********************************************************************************
    Public Function GetCircuitText() As String
        ' Numbers 1 to 22 map to their ordinal words, e.g. 7 gives "SEVENTH"; any other value,
        ' such as 0 or 23, gives "COOK".
        Select Case propCircuit
            Case 1
                Return "FIRST"
            Case 2
                Return "SECOND"
            Case 3
                Return "THIRD"
            Case 4
                Return "FOURTH"
            Case 5
                Return "FIFTH"
            Case 6
                Return "SIXTH"
            Case 7
                Return "SEVENTH"
            Case 8
                Return "EIGHTH"
            Case 9
                Return "NINTH"
            Case 10
                Return "TENTH"
            Case 11
                Return "ELEVENTH"
            Case 12
                Return "TWELFTH"
            Case 13
                Return "THIRTEENTH"
            Case 14
                Return "FOURTEENTH"
            Case 15
                Return "FIFTEENTH"
            Case 16
                Return "SIXTEENTH"
            Case 17
                Return "SEVENTEENTH"
            Case 18
                Return "EIGHTEENTH"
            Case 19
                Return "NINETEENTH"
            Case 20
                Return "TWENTIETH"
            Case 21
                Return "TWENTY-FIRST"
            Case 22
                Return "TWENTY-SECOND"
            Case Else
                Return "COOK"
        End Select
    End Function

    '*********************************************************************************
    '*   Purpose: Retreives the Appellate District text for the petition
    '*********************************************************************************
    Public Function GetAppellateDistrict() As String
        Dim objAdo As New DataReader
        Dim DistNumber As Integer

        ' Preset so that "COOK" is returned when no row matches the circuit or the district number
        ' is outside 2 to 5, e.g. district 1.
        GetAppellateDistrict = "COOK"
        ' The parameter is the current circuit, so a value assigned through Circuit after
        ' construction is the one looked up.
        objAdo.Connect("Select DISTRICTNO from GALIMG.IMGAPDIST WHERE CIRCUITNO = ?", propCircuit)
        If objAdo.HasRows Then
            ' Only the first matching row is read.
            objAdo.Read()
            DistNumber = objAdo.GetInteger("DISTRICTNO")
            Select Case DistNumber
                Case 2
                    GetAppellateDistrict = "SECOND"
                Case 3
                    GetAppellateDistrict = "THIRD"
                Case 4
                    GetAppellateDistrict = "FOURTH"
                Case 5
                    GetAppellateDistrict = "FIFTH"
            End Select
        End If

        ' The return value is already assigned, so the reader can be released before leaving.
        objAdo.Dispose()

    End Function

    '*********************************************************************************
    '*  Purpose: Initializes variable for the class
    '*********************************************************************************
    Public Sub New()
        Dim objAdo As New DataReader

        ' There is no WHERE clause: the row used is whichever one the query returns first.
        objAdo.Connect("Select SFTCLK,SFTCIR,SFTCO,SFTWAR,SFTFLG1,SFTFLG3 From GALCRT.ARYSFT")

        objAdo.Read()
        propCircuitClerk = objAdo.GetString("SFTCLK")
        propCountyName = objAdo.GetString("SFTCO")
        ' SFTCIR is read as a Short and widened into the Integer field that GetCircuitText and
        ' GetAppellateDistrict switch on.
        propCircuit = objAdo.GetShort("SFTCIR")

        propActiveWarrant = objAdo.GetString("SFTWAR") = "Y"
        propOPAddress = objAdo.GetString("SFTFLG1") = "Y"
        propViewAddress = objAdo.GetString("SFTFLG3") = "Y"

        ' The reader is released at the end of the constructor; afterwards the properties hold
        ' plain copies with no connection behind them.
        objAdo.Dispose()
    End Sub
End Class
