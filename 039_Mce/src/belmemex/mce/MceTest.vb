' Wraps one MceTestType with the setup and teardown an MCE test run goes through. The constructor
' fetches the MCERunNet component and runs the initial setup. RunTest runs the pre-test logic,
' stamps the start time, delegates to the wrapped test, then runs the post-test logic and finishes
' the run on that component. Progress and status go through the wrapped test's TestStatusUpdater,
' and SaveTest is delegated to the wrapped test.
Imports belmemex.util
Imports belmemex.util.General

Namespace belmemex.mce
Partial Public Class MceTest
    Protected refs As ReferenceObjects
    Protected MCERun As Object
    Protected data As MceTestDataStore

    Private _internalTest As MceTestType
    Private _valueChecker As CheckValues

    Private _actualTestTypeId As Integer

    Public Sub New(ByRef references As ReferenceObjects, ByRef dataStore As MceTestDataStore, ByRef mceTestType As MceTestType)
        refs = references
        data = dataStore
        MCERun = refs.UI.getcomponentref("MCERunNet")
        _internalTest = mceTestType
        _valueChecker = New CheckValues(data, refs)
        Me.RunInitialTestSetup()
    End Sub

    Protected Sub RunPostTestLogic()
        MCERun.RunPostTestLogic()
    End Sub

    Public Function RunTest() As TestResult
        Me.TestEvents.UpdateTestProgressChanged(0)
        Me.TestEvents.TestStatusUpdate(MultiLang.Translate("Initializing Test Setup..."))

        Me.RunPreTestLogic()
        Me.SetDatesAndTimes()

        Dim result As TestResult = Me._internalTest.RunTest(data, MCERun)
        ' This is set after the test, so SetDatesAndTimes above converted the start time with the
        ' test type id the store held before.
        data.TestTypeId = 23
        Me.RunPostTestLogic()

        Call MCERun.FinishTest(Date.Now, True)

        Me.TestEvents.UpdateTestProgressChanged(100)
        Me.TestEvents.UpdateSubTestProgressChanged(100)
        Return result
    End Function

    Private Sub SetDatesAndTimes()
        ' One UTC start time feeds both the display text and the stored GMT value.
        Dim testStartFromComputer As DateTime = Now.ToUniversalTime
        data.DisplayDateTime = BelmemexTimeZoneInformation.ConvertAndFormatDisplayDateTime(testStartFromComputer)
        data.GMTDateTime = convertTestDateTime(testStartFromComputer, data.TestTypeId)
    End Sub

    Public ReadOnly Property MceData As MceTestDataStore
        Get
            Return Me.data
        End Get
    End Property

    Public ReadOnly Property TestEvents() As TestStatusUpdater
        Get
            Return _internalTest.TestEvents
        End Get
    End Property

    Public Function SaveTest() As Boolean
        Return _internalTest.SaveTest(refs)
    End Function

    Public ReadOnly Property InternalTest As MceTestType
        Get
            Return _internalTest
        End Get
    End Property
End Class
End Namespace
