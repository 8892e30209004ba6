Imports System.CodeDom.Compiler
Imports System.Runtime.Serialization

Namespace Rendalor.Services

    ' Specifies the mode in which the application may start.
    <DataContract(Name:="ApplicationModeEnum", [Namespace]:="http://schemas.datacontract.org/2004/07/Rendalor.Services")> _
    <GeneratedCode("System.Runtime.Serialization", "4.0.0.0")> _
    Public Enum ApplicationModeEnum As Integer
        ' Provides normal access to the application.
        <EnumMember()> _
        Normal = 0
        ' Provides troubleshooting access to the application.
        <EnumMember()> _
        Troubleshooting = 1
        ' Provides simulation access to the application.
        <EnumMember()> _
        Simulation = 2
        ' Provides engineering access to the application.
        <EnumMember()> _
        Engineering = 3
        ' Provides service access to the application.
        <EnumMember()> _
        Service = 4
    End Enum

    ' Specifies the mode in which the production tests are being executed.
    <DataContract(Name:="ProductionTestModeEnum", [Namespace]:="http://schemas.datacontract.org/2004/07/Rendalor.Services")> _
    <GeneratedCode("System.Runtime.Serialization", "4.0.0.0")> _
    Public Enum ProductionTestModeEnum As Integer
        ' Test production units before they are shipped.
        <EnumMember()> _
        TestProduction = 0
        ' Test production units that have been returned.
        <EnumMember()> _
        TestReturn = 1
    End Enum
End Namespace
