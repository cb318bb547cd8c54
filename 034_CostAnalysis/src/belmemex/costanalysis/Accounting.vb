Namespace belmemex.costanalysis


    ''' <summary>
    ''' Provides the necessary accounting analysis tool to calculate the cost based on the options outlined in the
    ''' efficient motors business case
    ''' </summary>
    ''' <remarks></remarks>
    Public Class Accounting
        Implements ICloneable

#Region "Variables"
        ''' <summary>
        ''' All fields start at 0, so a new instance gives 0 results until the inputs are set and
        ''' the calculations are run.
        ''' </summary>
        Private _repairReplace As Double = 0
        Private _finalCostMotor As Double = 0
        Private _discount As Double = 0
        Private _removeInstall As Double = 0
        Private _salvage As Double = 0
        Private _miscCosts As Double = 0
        Private _annualEnergyUsage As Double = 0
        Private _annualDemandCharges As Double = 0
        Private _totalAnnualEnergyCost As Double = 0
        Private _totalCost As Double = 0
#End Region

#Region "Properties"
        Public Property RepairReplace() As Double
            Get
                Return _repairReplace
            End Get
            Set(ByVal Value As Double)
                _repairReplace = Value
            End Set
        End Property

        Public Property FinalCostMotor() As Double
            Get
                Return _finalCostMotor
            End Get
            Set(ByVal Value As Double)
                _finalCostMotor = Value
            End Set
        End Property

        Public Property Discount() As Double
            Get
                Return _discount
            End Get
            Set(ByVal Value As Double)
                _discount = Value
            End Set
        End Property

        Public Property RemoveInstall() As Double
            Get
                Return _removeInstall
            End Get
            Set(ByVal Value As Double)
                _removeInstall = Value
            End Set
        End Property

        Public Property Salvage() As Double
            Get
                Return _salvage
            End Get
            Set(ByVal Value As Double)
                _salvage = Value
            End Set
        End Property

        Public Property MiscCosts() As Double
            Get
                Return _miscCosts
            End Get
            Set(ByVal Value As Double)
                _miscCosts = Value
            End Set
        End Property

        Public Property AnnualEnergyUsage() As Double
            Get
                Return _annualEnergyUsage
            End Get
            Set(ByVal Value As Double)
                _annualEnergyUsage = Value
            End Set
        End Property

        Public Property AnnualDemandCharges() As Double
            Get
                Return _annualDemandCharges
            End Get
            Set(ByVal Value As Double)
                _annualDemandCharges = Value
            End Set
        End Property

        Public Property TotalAnnualEnergyCost() As Double
            Get
                Return _totalAnnualEnergyCost
            End Get
            Set(ByVal Value As Double)
                _totalAnnualEnergyCost = Value
            End Set
        End Property

        Public Property TotalCost() As Double
            Get
                Return _totalCost
            End Get
            Set(ByVal Value As Double)
                _totalCost = Value
            End Set
        End Property
#End Region

        ''' <summary>
        ''' Provides the copying functionality to make a duplicate copy of the object
        ''' </summary>
        ''' <returns>A new instance of the object that has been copied from the original</returns>
        ''' <remarks></remarks>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            ' A shallow copy is enough here, because every field is a Double. The copy shares no
            ' state with the original.
            Return Me.MemberwiseClone()
        End Function

        ''' <summary>
        ''' Provides a macro to calculate the complete cost analysis from a single running of the code
        ''' It provides all of the calculations to provide energy usages, total annual energy costs from
        ''' the motor efficiency and the system efficiency.
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub RunAccountingCalculations()
            ' The inner blocks each catch Exception themselves, so this outer block only handles
            ' anything that gets past them. The method never throws to its caller.
            Try
                Try
                    ' FinalCostMotor must be set before TotalCost, because the next step reads it.
                    ' If this call throws, FinalCostMotor keeps whatever it held before this run,
                    ' and TotalCost is then built from that older value.
                    FinalCostMotor = AssetCalculations.calcFinalCostOfMotor(RepairReplace, Discount)
                Catch e As Exception ' Can have a wide variety of exceptions which we can just defer
                    ' ignoring as it will leave the value at the default of what it is prior to the 
                    ' value being set
                End Try

                Try
                    ' If this call throws, TotalCost keeps its value from before the call. A
                    ' failure in the first step does not stop this one from running.
                    TotalCost = AssetCalculations.calcTotalCost(FinalCostMotor, RemoveInstall, Salvage, MiscCosts)
                Catch e As Exception ' Can occur just ignore the exception
                    ' ignoring as it will leave the value at the default of what it is prior to the 
                    ' value being set
                End Try

                ' The annual energy usage calculations are not done here, as they are accomplished
                ' at a higher level in the heirarchy as they are dependent on information which is 
                ' outside the purview of this class object
            Catch
                ' Ignoring anything caught here

            End Try
        End Sub
    End Class

    ''' <summary>
    ''' Provides the necessary accounting analysis tool to calculate the cost based on the options outlined
    ''' in the efficient motors business case
    ''' </summary>
    ''' <remarks></remarks>
    Public Class AccountingMinor
        Implements ICloneable

#Region "Variables"
        Private _annualSavings As Double = 0
        Private _costDifference As Double = 0
        ''' <summary>
        ''' Both constructors keep this 0.05 unless InterestRate is set. The parameterless
        ''' constructor sets nothing else.
        ''' </summary>
        Private _interestRate As Double = 0.05
        Private _simplePayback As Double = 0
        Private _capitalRecovery As Double = 0
#End Region

#Region "Constructors"
        Public Sub New()

        End Sub

        ''' <summary>
        ''' Each argument is assigned through its property rather than its field, so the
        ''' CapitalRecovery check applies here as well.
        ''' </summary>
        Public Sub New(ByVal newAnnualSavings As Double, ByVal newCostDifference As Double, ByVal newInterestRate As Double, ByVal newSimplePayback As Double, ByVal newCapitalRecovery As Double)
            AnnualSavings = newAnnualSavings
            CostDifference = newCostDifference
            InterestRate = newInterestRate
            SimplePayback = newSimplePayback
            CapitalRecovery = newCapitalRecovery
        End Sub
#End Region

#Region "Properties"
        ''' <summary>
        ''' Values are copied through the properties, so the copy goes through the same
        ''' CapitalRecovery check. The source value is already finite, so the copy matches it.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim newAccountingMinor As New AccountingMinor
            newAccountingMinor.AnnualSavings = AnnualSavings
            newAccountingMinor.CostDifference = CostDifference
            newAccountingMinor.InterestRate = InterestRate
            newAccountingMinor.SimplePayback = SimplePayback
            newAccountingMinor.CapitalRecovery = CapitalRecovery
            Return newAccountingMinor
        End Function

        Public Property CapitalRecovery() As Double
            Get
                Return _capitalRecovery
            End Get
            Set(ByVal Value As Double)
                ' NaN and infinity are stored as 0. This also covers values passed through the
                ' constructor and Clone, so CapitalRecovery always holds a finite number. A stored
                ' 0 cannot be told apart from a real zero result.
                If Double.IsNaN(Value) Then
                    _capitalRecovery = 0
                ElseIf Double.IsInfinity(Value) Then
                    _capitalRecovery = 0
                Else
                    _capitalRecovery = Value
                End If
            End Set
        End Property

        Public Property AnnualSavings() As Double
            Get
                Return _annualSavings
            End Get
            Set(ByVal Value As Double)
                _annualSavings = Value
            End Set
        End Property

        Public Property CostDifference() As Double
            Get
                Return _costDifference
            End Get
            Set(ByVal Value As Double)
                _costDifference = Value
            End Set
        End Property

        Public Property InterestRate() As Double
            Get
                Return _interestRate
            End Get
            Set(ByVal Value As Double)
                _interestRate = Value
            End Set
        End Property

        Public Property SimplePayback() As Double
            Get
                Return _simplePayback
            End Get
            Set(ByVal Value As Double)
                _simplePayback = Value
            End Set
        End Property
#End Region

#Region "Methods"
        Public Sub RunPaybackCalculations()
            Try
                ' This result is stored as is, with no NaN or infinity check, unlike
                ' CapitalRecovery. If the call throws, SimplePayback keeps its earlier value.
                SimplePayback = AssetCalculations.calcSimplePayback(CostDifference, AnnualSavings)
            Catch e As Exception
                ' do nothing
            End Try

            Try
                ' This runs even if the simple payback step failed, because the two results do not
                ' depend on each other.
                CapitalRecovery = AssetCalculations.calcCapitalRecovery(AnnualSavings, InterestRate, CostDifference)
            Catch e As Exception
                ' do nothing
            End Try
        End Sub
#End Region
    End Class
End Namespace
