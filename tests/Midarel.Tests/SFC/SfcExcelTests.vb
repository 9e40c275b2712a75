Imports Midarel.Entity
Imports Midarel.SFC.Controller
Imports Midarel.SFC.Entity
Imports Midarel.SFC.Manager
Imports VALRIVIA.Framework.UI.Forms.Control

Namespace SFC

    ''' <summary>
    ''' The workbooks of 007: the address template handed out and read back, and the model list.
    ''' </summary>
    Public Class SfcExcelTests
        Implements IDisposable

        ''' <summary>
        ''' One SfcTestData per test, released in Dispose.
        ''' </summary>
        Private ReadOnly _data As New SfcTestData()

        Public Sub Dispose() Implements IDisposable.Dispose
            _data.Dispose()
        End Sub

        ''' <summary>
        ''' A fresh manager on each call, chosen by the factory from the Compliant model defaults,
        ''' so no two uses share event handlers or imported settings.
        ''' </summary>
        Private Function CompliantExcel() As AbstractExcelManager
            Return New ExcelManagerFactory().GetExcelManager(New MessageManager(), SfcTestData.ModelDefault(SystemTypes.Compliant), New Parameter())
        End Function

        <Fact>
        Public Sub AddressTemplateIsExportedWithOnlyTheAddressSheetAndTheSystemType()
            Dim path As String = _data.WorkPath("address.xlsx")

            CompliantExcel().ExportTemplate(path)

            Using excel As New ExcelController()
                excel.Load(path)
                ' The exported template keeps the Address sheet but drops Notes.
                Assert.False(excel.ExistsSheet("Notes"))
                Assert.True(excel.ExistsSheet("Address"))
                excel.Sheet = "Setting"
                ' Cell 0,0 of the Setting sheet holds the system type name.
                Assert.Equal("Compliant", excel.GetValue(0, 0).ToString())
            End Using
        End Sub

        <Fact>
        Public Sub AddressTemplateExportedInTheBackgroundReportsAFailedSave()
            Dim done As New Threading.ManualResetEventSlim()
            Dim result As ProcessStateChangedEventArgs = Nothing
            Dim manager As AbstractExcelManager = CompliantExcel()
            ' The handler stores the event args before signalling, so the reads after Wait see
            ' them.
            AddHandler manager.ProcessStateChanged, Sub(sender, e)
                                                        result = e
                                                        done.Set()
                                                    End Sub

            ' The folder of the save path does not exist.
            manager.BeginExportTemplate(_data.WorkPath("missing", "address.xlsx"))

            ' Waits up to 60 seconds for the background export to report; a timeout fails the test
            ' instead of hanging it.
            Assert.True(done.Wait(TimeSpan.FromSeconds(60)), "no state was reported")
            ' The failed save ends as Cancelled with the exception attached rather than thrown to
            ' the caller.
            Assert.Equal(ProcessState.Cancelled, result.State)
            Assert.NotNull(result.Exception)
        End Sub

        <Fact>
        Public Sub FilledAddressTemplateIsImportedIntoNewSettingsOrRefused()
            Dim path As String = _data.WorkPath("filled.xlsx")
            Using excel As New ExcelController()
                excel.Load(SfcTestData.DataPath("Address.xlsx"))
                excel.Sheet = "Address"
                ' Cell 1,1 of the Address sheet holds the building name read back on import.
                excel.SetValue(1, 1, "NorthWing")
                excel.Save(path)
            End Using
            Dim states As New List(Of ProcessState)
            Dim manager As AbstractExcelManager = CompliantExcel()
            ' Every reported state is recorded; only the last one is asserted.
            AddHandler manager.ProcessStateChanged, Sub(sender, e) states.Add(e.State)

            manager.ImportTemplate(path)

            Assert.Equal(ProcessState.Finished, states.Last())
            Assert.Equal("NorthWing", manager.GetSettings.SystemSetting.BuildingName)
            Assert.Equal(SystemTypes.Compliant, manager.GetSettings.SystemType)

            ' A workbook made for other systems is refused and publishes no settings.
            Using excel As New ExcelController()
                excel.Load(path)
                excel.Sheet = "Address"
                ' A different value in cell 0,0 marks the workbook as one made for another system.
                excel.SetValue(0, 0, "30")
                excel.Save(_data.WorkPath("other.xlsx"))
            End Using
            Dim refused As AbstractExcelManager = CompliantExcel()
            ' The same list collects the states, so Last now shows the outcome of the refused
            ' import.
            AddHandler refused.ProcessStateChanged, Sub(sender, e) states.Add(e.State)
            refused.ImportTemplate(_data.WorkPath("other.xlsx"))
            Assert.Equal(ProcessState.Cancelled, states.Last())
            ' A refused import publishes no settings.
            Assert.Null(refused.GetSettings)
        End Sub

        <Fact>
        Public Sub ModelListWorkbookListsTheMultiModelsOfTheModelMaster()
            ' The list is built from the same frequency 60, "STD" model master that the data tests
            ' load.
            Dim parameter As New Parameter() With {.EquipmentEntity = New EquipmentManager().GetModel(60, "STD")}
            Dim path As String = _data.WorkPath("models.xlsx")

            Call New ModelListManager(New MessageManager(), parameter).MakeModelList(path)

            Using excel As New ExcelController()
                excel.Load(path)
                excel.Sheet = "model"
                ' The models appear in cells 1,3 and 1,4 in their sorted order, and cell 0,0 heads
                ' the sheet with "Outdoor".
                Assert.Equal("MMY-080", excel.GetValue(1, 3).ToString())
                Assert.Equal("MMY-100", excel.GetValue(1, 4).ToString())
                Assert.Equal("Outdoor", excel.GetValue(0, 0).ToString())
            End Using
        End Sub

    End Class

End Namespace
