''' <summary>
''' Runs the add-ons at the program's access points. Each access point has its own add-on
''' assembly beside the program, PCDOIAddOn_&lt;point&gt;.dll with the class
''' PCDOIAddOn_&lt;point&gt;.AddOnsClass, whose methods are named in the settings (joined with "|").
''' </summary>
Module mdlAddOnsAccessPoints

    ''' <summary>
    ''' Calls each method of ListOfUsedMethod on the add-on of AccessPoint, passing ByRef the list
    ''' {log folder, main window, APPSetting}. Returns True when Use is off or every method ran;
    ''' False when the add-on or a method is missing, a method failed, or the add-on answers
    ''' Abort = True, which stops the remaining methods.
    ''' </summary>
    Public Function RunAddOns(ByVal Use As Boolean, ByVal ListOfUsedMethod As String, ByVal Message As String, ByVal AccessPoint As String) As Boolean
        If Not Use Then Return True
        Dim AllRan As Boolean = True
        Try
            Dim AddOnName As String = AddOnNamespace(AccessPoint)
            Dim AddOnFile As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, AddOnName & ".dll")
            If AddOnName Is Nothing OrElse Not File.Exists(AddOnFile) Then
                InfoPfadExistiertNicht(AddOnFile)
                Return False
            End If

            Dim AddOnType As Type = Reflection.Assembly.LoadFrom(AddOnFile).GetType(AddOnName & ".AddOnsClass", True)
            Dim AddOn As Object = Activator.CreateInstance(AddOnType)
            Dim MyObjects As New List(Of Object) From {APPSetting.FolderAlleUserEinstellungen, FrmHaupt, APPSetting}

            For Each Method As String In Split(ListOfUsedMethod, "|")
                Method = Method.Trim
                If Method = "" Then Continue For
                Dim AddOnMethod As Reflection.MethodInfo = AddOnType.GetMethod(Method)
                If AddOnMethod Is Nothing Then
                    InfoMethodeExistiertNichtInDerAddOnDLL(Method, AccessPoint)
                    AllRan = False
                    Continue For
                End If
                If DebugMode Then WriteLogFile($"{Message}: <{AccessPoint}> {AddOnName}.{Method}")

                ' Main(ref List<object>) may replace the list; it is taken back for the next method.
                Dim Arguments As Object() = If(AddOnMethod.GetParameters.Length = 0, Nothing, {MyObjects})
                AddOnMethod.Invoke(AddOn, Arguments)
                If Arguments IsNot Nothing Then MyObjects = TryCast(Arguments(0), List(Of Object))

                If DllSendsAbort(AddOn, "Abort") Then Return False
            Next
        Catch ex As Exception
            WriteError(If(ex.InnerException, ex).StackTrace, True, False)
            Return False
        End Try
        Return AllRan
    End Function

    ''' <summary>
    ''' Namespace (and assembly name) of the add-on for an access point as the callers name it;
    ''' Nothing for an unknown access point.
    ''' </summary>
    Private Function AddOnNamespace(ByVal AccessPoint As String) As String
        Select Case AccessPoint
            Case "On start of Operator Interface" : Return "PCDOIAddOn_OnStartOfOperatorInterface"
            Case "Before start part program" : Return "PCDOIAddOn_BeforeProgramStart"
            Case "Before closing part program" : Return "PCDOIAddOn_BeforeClosingPartProgram"
            Case "After closing part program" : Return "PCDOIAddOn_AfterClosingPartProgram"
            Case "After creating file for Settings by pallet run" : Return "PCDOIAddOn_AfterCreatingFileForSettingsByPalletRun"
            Case "After received data from barcode reader" : Return "PCDOIAddOn_AfterReceivedDataFromBarCodeReader"
            Case "After received data from barcode reader for the text box" : Return "PCDOIAddOn_AfterReceivedDataFromBarCodeReaderByTextbox"
            Case "After Part Program Was Open" : Return "PCDOIAddOn_AfterPartProgramWasOpen"
            Case "After closing of picture form" : Return "PCDOIAddOn_AfterClosingOfPictureForm"
        End Select
        Return Nothing
    End Function

End Module
