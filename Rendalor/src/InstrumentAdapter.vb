' Loads an instrument driver assembly from a configured library folder at run time, then creates
' and queries its instrument type only through reflection. Every public helper first calls
' LoadAssembly, which caches the loaded assembly in a static local shared by all calls. When the
' assembly is missing, the helpers return Nothing or False. The type names in the constants must
' match the driver exactly, and the enum name uses the "+" reflection form for a type nested
' inside the instrument type. Errors are logged through WriteLog rather than thrown to the caller.
Imports System.Reflection

Public Class InstrumentAdapter
    Public Const instrumentAssemblyName As String = "Rendalor.Instrument.dll"
    Public Const instrumentObjectName As String = "Rendalor.Instrument.InstrumentObject"
    Public Const enumObjectName As String = "Rendalor.Instrument.InstrumentObject+HWInterfaceType"

    Shared Function LoadAssembly() As Assembly
        ' Static keeps the loaded assembly across calls, so LoadFrom runs once; while it is still
        ' Nothing, such as after a missing file or a failed load, each later call tries again.
        Static targetAssembly As Assembly = Nothing
        Try
            If targetAssembly Is Nothing Then
                ' The setting and the file name are joined with no separator, so DirTestLibrary
                ' must end with one.
                Dim assemblyName As String = My.Settings.DirTestLibrary & instrumentAssemblyName
                If Not System.IO.File.Exists(assemblyName) Then
                    WriteLog("Please install Test Library or check Library path.", TraceEventType.Information)
                    Return Nothing
                End If

                WriteLog("Loading assembly '" & assemblyName & "'", TraceEventType.Information)

                targetAssembly = System.Reflection.Assembly.LoadFrom(assemblyName)
            End If
        Catch ex As Exception
            WriteLog("Error occured during LoadAssembly of Instrument driver. ", ex, TraceEventType.Error)
        End Try
        Return targetAssembly
    End Function

    Shared Function GetInstrumentObjectFromString(address As String) As Object
        Dim instrumentObject As Object = Nothing
        Dim createType() As Object
        Dim constructorInfoObj As ConstructorInfo
        Dim targetAssembly As Assembly
        Try
            targetAssembly = LoadAssembly()
            If targetAssembly Is Nothing Then
                WriteLog("Target Assembly is empty (GetInstrumentObjectFromString). ", TraceEventType.Error)
                Return Nothing
            End If

            ' Assembly.GetType returns Nothing for an unknown name; GetConstructor then throws,
            ' and the catch returns Nothing.
            Dim targetType As Type = targetAssembly.GetType(instrumentObjectName)
            Dim paramType(0) As Type
            paramType(0) = GetType(String)

            ' Only a public constructor taking exactly one String matches, and the address becomes
            ' its only argument.
            constructorInfoObj = targetType.GetConstructor(paramType)
            If constructorInfoObj Is Nothing Then
                MessageBox.Show("Could not able to create Instrument Object.", "Instrument Object Error.")
                WriteLog("ConstructorInfo of Instrument driver is Nothing.", TraceEventType.Warning)
                Return Nothing
            End If

            Dim paramValues(0) As Object
            paramValues(0) = address
            createType = paramValues

            ' Exceptions thrown inside the constructor arrive wrapped in a
            ' TargetInvocationException, whose ToString in the log includes the inner error.
            instrumentObject = constructorInfoObj.Invoke(createType)
        Catch ex As Exception
            WriteLog("Error occured while creating Instrument Object from Instrument driver. " & ex.ToString, TraceEventType.Error)
        End Try

        Return instrumentObject
    End Function

    Shared Function GetInstrumentObjectFromEnumString(interfaceType As [Enum], address As String) As Object
        Dim instrumentObject As Object = Nothing
        Dim createType() As Object
        Dim constructorInfoObj As ConstructorInfo
        Dim targetAssembly As Assembly
        Try
            targetAssembly = LoadAssembly()
            If targetAssembly Is Nothing Then
                WriteLog("Target Assembly is empty (GetInstrumentObjectFromEnumString). ", TraceEventType.Error)
                Return Nothing
            End If

            Dim targetType As Type = targetAssembly.GetType(instrumentObjectName)
            Dim paramValues() As Object = {interfaceType, address}
            createType = paramValues
            Dim paramType(1) As Type
            ' The enum parameter type is resolved from the loaded assembly itself, so the lookup
            ' matches a constructor declared as (driver enum, String).
            paramType(0) = GetTypeFromString(enumObjectName)
            paramType(1) = GetType(String)
            Dim constInfo() As ConstructorInfo = targetType.GetConstructors
            constructorInfoObj = targetType.GetConstructor(paramType)

            If constructorInfoObj Is Nothing Then
                WriteLog("ConstructorInfo of Instrument driver is Nothing.", TraceEventType.Warning)
                Return Nothing
            End If
            ' interfaceType must be a value of that driver enum; a value of any other enum type
            ' makes Invoke throw, and the method returns Nothing.
            instrumentObject = constructorInfoObj.Invoke(New Object() {interfaceType, address})
        Catch ex As Exception
            WriteLog("Error occured while creating Instrument Object from Instrument driver. " & ex.ToString, TraceEventType.Error)
        End Try

        Return instrumentObject
    End Function
    Shared Function GetEnumDictionary() As Dictionary(Of String, Int32)
        Dim returnDic As New Dictionary(Of String, Int32)

        Dim targetAssembly As Assembly = LoadAssembly()
        If targetAssembly Is Nothing Then
            WriteLog("Target Assembly is empty(GetEnumDictionary). ", TraceEventType.Error)
            Return Nothing
        End If

        Dim interfaceType As Type = targetAssembly.GetType(enumObjectName)
        ' GetFields on an enum type returns its named constants plus the instance field value__,
        ' which holds the underlying number and is skipped below.
        Dim enumFields() As System.Reflection.FieldInfo = interfaceType.GetFields
        For Each item In enumFields
            If item.Name.Equals("value__") Then
                Continue For
            End If
            ' Each constant's raw value is converted to Int32, so a member whose value is 2 is
            ' stored as its name mapped to 2; names are unique within one enum, so Add cannot
            ' collide.
            returnDic.Add(item.Name, item.GetRawConstantValue)
        Next

        Return returnDic
    End Function
    Shared Function FindInstrument(interfaceType As [Enum], ByRef instrumentNames() As String) As Boolean
        Dim Result As Boolean = False

        Try
            Dim targetAssembly As Assembly = LoadAssembly()
            If targetAssembly Is Nothing Then
                WriteLog("Target Assembly is empty(FindInstrument). ", TraceEventType.Error)
                Return False
            End If

            Dim targetType As Type = targetAssembly.GetType(instrumentObjectName)
            Dim paramValues() As Object = {interfaceType, instrumentNames}
            ' GetMethod looks up the public FindInstrument by name; if the type has several
            ' overloads with that name it throws, and the method returns False.
            Dim findMethod As MethodInfo = targetType.GetMethod("FindInstrument")

            ' FindInstrument is invoked as a shared method, so the instance argument is Nothing,
            ' and its Object result is converted to Boolean.
            Result = findMethod.Invoke(Nothing, paramValues)
            ' Reflection writes ByRef arguments back into the argument array, so element 1 now
            ' holds the names the driver filled in.
            instrumentNames = paramValues(1)
        Catch ex As Exception
            WriteLog("Error occured while Finding Instrument. " & ex.StackTrace, TraceEventType.Error)
        End Try

        Return Result
    End Function

    Shared Function GetTypeFromString(typeName As String) As Type
        Dim returnValue As Type = Nothing

        Try
            Dim targetAssembly As Assembly = LoadAssembly()
            If targetAssembly Is Nothing Then
                WriteLog("Target Assembly is empty(GetTypeFromString). ", TraceEventType.Error)
                Return Nothing
            End If

            returnValue = targetAssembly.GetType(typeName)
        Catch ex As Exception
            WriteLog("Error occured while getting Instrument type from String. ", TraceEventType.Error)
        End Try

        Return returnValue
    End Function
End Class
