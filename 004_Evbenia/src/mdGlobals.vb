' Holds the program's entry point and shared helpers. main registers and locks the Nevron license,
' builds frmMain from the command-line arguments into mainFrm, and shows the splash form, which
' closes itself on its timer. It then runs the message loop and writes any exception from it to
' the console. getDi reads mainFrm, so it works only after main has set it.
Imports Infragistics.Win
Imports Nevron.GraphicsCore

Module mdGlobals

#Region " Variables Etc "
    Public Const PI As Double = 3.14159
    Friend _CurrentScaleFactor As Double = 1.0
    Friend Delegate Sub ChangedObject(ByVal sender As Object, ByVal data As String)
    Friend mainFrm As frmMain
#End Region


    <STAThread()> Public Sub main(ByVal args() As String)
        Dim currentLic As Nevron.Utility.NLicense = New Nevron.Utility.NLicense("YOUR-NEVRON-LICENSE-KEY")
        Nevron.Utility.NLicenseManager.Instance.SetLicense(currentLic)
        Nevron.Utility.NLicenseManager.Instance.LockLicense = True

        mainFrm = New frmMain(args)

        Try

            Dim sf As New SplashScreen
            sf.Show()

            System.Windows.Forms.Application.Run(mainFrm)

        Catch ex As Exception
            Console.WriteLine(ex.Message)
        End Try


    End Sub

    Friend Function GetFriendlyName(ByVal t As Type) As String

        ' This returns Nothing when the type has no attributes. The first attribute must be an
        ' EvbeniaObjectAttribute, or the cast throws.
        If t.GetCustomAttributes(False).Length > 0 Then
            Dim s As String = CType(t.GetCustomAttributes(False)(0), EvbeniaObjectAttribute).Name
            Return s
        End If

    End Function


    ''' <summary>
    ''' Uses the same lookup as GetFriendlyName, with the same rules for Nothing and the cast, and
    ''' also returns the attribute's Name.
    ''' </summary>
    Friend Function GetFriendlyDescription(ByVal t As Type) As String

        If t.GetCustomAttributes(False).Length > 0 Then
            Dim s As String = CType(t.GetCustomAttributes(False)(0), EvbeniaObjectAttribute).Name
            Return s
        End If

    End Function


    ''' <summary>
    ''' Gives how many pixels one unit of the given measure spans at the document's resolution,
    ''' which is used for both axes.
    ''' </summary>
    Public Function getDi(ByVal unit As NMeasurementUnit) As Single
        Dim mysc As New Nevron.GraphicsCore.NMeasurementUnitConverter(mainFrm.pnlView.drawDocument.Resolution, mainFrm.pnlView.drawDocument.Resolution)
        Return mysc.ConvertX(unit, NGraphicsUnit.Pixel, 1.0)

    End Function
End Module
