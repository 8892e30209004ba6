-- Schema of the main test database (SQL Server, T-SQL): the tables and columns the Adapter,
-- Transaction and the test executive read and write. Run it on an empty database to create it;
-- the SQL Server stand-in (stubs/SqlServer) creates a new database from this file on first use.
-- Written from the code's own SQL and column names; one column a line.

-- ---------------------------------------------------------------------------------------------
-- Models and products
-- ---------------------------------------------------------------------------------------------
CREATE TABLE [dbo].[Models] (
    [ModelID] int IDENTITY(1,1) NOT NULL,
    [ModelDescription] varchar(50) NOT NULL,
    [ExtProductDescription] varchar(255) NULL,
    [ReportID] int NULL,
    [TestLibraryID] int NULL,
    [Service] bit NOT NULL DEFAULT (0),
    [UncertaintyType] int NULL,
    CONSTRAINT [PK_Models] PRIMARY KEY CLUSTERED ([ModelID])
)
GO

CREATE TABLE [dbo].[Reports] (
    [ReportID] int IDENTITY(1,1) NOT NULL,
    [ReportFileName] varchar(255) NULL,
    [ServiceReportFileName] varchar(255) NULL,
    [Option97ReportFileName] varchar(255) NULL,
    [Option99ReportFileName] varchar(255) NULL,
    CONSTRAINT [PK_Reports] PRIMARY KEY CLUSTERED ([ReportID])
)
GO

CREATE TABLE [dbo].[TestLibraries] (
    [TestLibraryID] int IDENTITY(1,1) NOT NULL,
    [LibraryName] varchar(255) NULL,
    CONSTRAINT [PK_TestLibraries] PRIMARY KEY CLUSTERED ([TestLibraryID])
)
GO

CREATE TABLE [dbo].[ProductStatus] (
    [StatusID] int NOT NULL,
    [StatusDescription] varchar(50) NULL,
    CONSTRAINT [PK_ProductStatus] PRIMARY KEY CLUSTERED ([StatusID])
)
GO

CREATE TABLE [dbo].[Products] (
    [ProductID] int IDENTITY(1,1) NOT NULL,
    [ModelID] int NOT NULL,
    [SerialNumber] varchar(50) NOT NULL,
    [Options] varchar(255) NULL,
    [ProductStatus] int NOT NULL,
    [FWVersion] varchar(50) NULL,
    [CalibrationType] int NULL,
    CONSTRAINT [PK_Products] PRIMARY KEY CLUSTERED ([ProductID])
)
GO

CREATE TABLE [dbo].[Manufacturing] (
    [ManufacturingID] int IDENTITY(1,1) NOT NULL,
    [ProductID] int NOT NULL,
    [FirstPassYield] bit NULL,
    [ShippedDate] datetime NULL,
    CONSTRAINT [PK_Manufacturing] PRIMARY KEY CLUSTERED ([ManufacturingID])
)
GO

CREATE TABLE [dbo].[Calibrations] (
    [CalibrationID] int IDENTITY(1,1) NOT NULL,
    [ModelID] int NOT NULL,
    [SerialNumber] varchar(50) NOT NULL,
    [RendalorReference] varchar(50) NULL,
    [Customer] varchar(255) NULL,
    [CalStatus] int NULL,
    [CalDate] datetime NULL,
    [CalCompletionDate] datetime NULL,
    [Notes] varchar(max) NULL,
    [PreCalProductID] int NULL,
    [MidCalProductID] int NULL,
    [PostCalProductID] int NULL,
    CONSTRAINT [PK_Calibrations] PRIMARY KEY CLUSTERED ([CalibrationID])
)
GO

CREATE TABLE [dbo].[MACAddressList] (
    [MACAddressID] int IDENTITY(1,1) NOT NULL,
    [MACAddress] varchar(50) NULL,
    [ProductID] int NULL,
    CONSTRAINT [PK_MACAddressList] PRIMARY KEY CLUSTERED ([MACAddressID])
)
GO

-- ---------------------------------------------------------------------------------------------
-- Tests and specifications
-- ---------------------------------------------------------------------------------------------
CREATE TABLE [dbo].[TestGroup] (
    [GroupID] int IDENTITY(1,1) NOT NULL,
    [GroupDescription] varchar(255) NULL,
    CONSTRAINT [PK_TestGroup] PRIMARY KEY CLUSTERED ([GroupID])
)
GO

CREATE TABLE [dbo].[ServiceTestGroup] (
    [ServiceGroupID] int IDENTITY(1,1) NOT NULL,
    [ServiceGroupDescription] varchar(255) NULL,
    CONSTRAINT [PK_ServiceTestGroup] PRIMARY KEY CLUSTERED ([ServiceGroupID])
)
GO

CREATE TABLE [dbo].[TestListModifiers] (
    [TestListModID] int NOT NULL,
    [TestListModifier] varchar(50) NULL,
    CONSTRAINT [PK_TestListModifiers] PRIMARY KEY CLUSTERED ([TestListModID])
)
GO

CREATE TABLE [dbo].[TestFlow] (
    [TestFlowID] int NOT NULL,
    [FlowDescription] varchar(50) NULL,
    [Aggregate] bit NULL,
    CONSTRAINT [PK_TestFlow] PRIMARY KEY CLUSTERED ([TestFlowID])
)
GO

CREATE TABLE [dbo].[TestResultType] (
    [ResultTypeID] int NOT NULL,
    [ResultTypeDescription] varchar(50) NULL,
    CONSTRAINT [PK_TestResultType] PRIMARY KEY CLUSTERED ([ResultTypeID])
)
GO

CREATE TABLE [dbo].[Tests] (
    [TestID] int IDENTITY(1,1) NOT NULL,
    [Test] varchar(255) NULL,
    [Measurement] varchar(255) NULL,
    [TestDescription] varchar(255) NULL,
    [MeasurementDescription] varchar(255) NULL,
    [GroupID] int NULL,
    [ServiceGroupID] int NULL,
    [TestListModID] int NULL,
    [TestFlowID] int NULL,
    [ResultTypeID] int NULL,
    [ExtTestGroupTitle] varchar(255) NULL,
    [TestType] int NULL,
    [PredecessorTestID] int NULL,
    [LibraryName] varchar(255) NULL,
    [ClassName] varchar(255) NULL,
    [MethodName] varchar(255) NULL,
    [Stimulas] varchar(max) NULL,
    [StimulasDescription] varchar(255) NULL,
    [SectionTitle] varchar(255) NULL,
    CONSTRAINT [PK_Tests] PRIMARY KEY CLUSTERED ([TestID])
)
GO

CREATE TABLE [dbo].[Specifications] (
    [SpecsID] int IDENTITY(1,1) NOT NULL,
    [TestID] int NOT NULL,
    [TestSpecUpperLimit] float NULL,
    [TestSpecLowerLimit] float NULL,
    [SalesSpecUpperLimit] float NULL,
    [SalesSpecLowerLimit] float NULL,
    [SpecUnits] varchar(50) NULL,
    [SpecDescription] varchar(255) NULL,
    [ReportOptionCode] varchar(255) NULL,
    [StartFreq] float NULL,
    [StartFreqUnits] varchar(10) NULL,
    [StopFreq] float NULL,
    [StopFreqUnits] varchar(10) NULL,
    [SParameter] varchar(50) NULL,
    [CenterFreq] float NULL,
    [CenterFreqUnits] varchar(10) NULL,
    [SpanFreq] float NULL,
    [SpanFreqUnits] varchar(10) NULL,
    [RBW] float NULL,
    [RBWUnits] varchar(10) NULL,
    [VBW] float NULL,
    [VBWUnits] varchar(10) NULL,
    CONSTRAINT [PK_Specifications] PRIMARY KEY CLUSTERED ([SpecsID])
)
GO

-- <station>Test / <station>Sequence: one pair for each Adapter.StationType member
CREATE TABLE [dbo].[ModelSpecsJoin] (
    [ModelID] int NOT NULL,
    [SpecsID] int NOT NULL,
    [Revision] int NULL,
    [FilterID] int NULL,
    [OptionCode] varchar(255) NULL,
    [ServiceOptionCode] varchar(255) NULL,
    [DateEffective] datetime NULL,
    [ProductionTest] bit NOT NULL DEFAULT (0),
    [ProductionSequence] int NULL,
    [ServiceTest] bit NOT NULL DEFAULT (0),
    [ServiceSequence] int NULL,
    [PilotTest] bit NOT NULL DEFAULT (0),
    [PilotSequence] int NULL,
    [UtilityTest] bit NOT NULL DEFAULT (0),
    [UtilitySequence] int NULL,
    [EngineeringTest] bit NOT NULL DEFAULT (0),
    [EngineeringSequence] int NULL,
    [TroubleshootingTest] bit NOT NULL DEFAULT (0),
    [TroubleshootingSequence] int NULL,
    [CalibrationTest] bit NOT NULL DEFAULT (0),
    [CalibrationSequence] int NULL,
    [VNACommonTest] bit NOT NULL DEFAULT (0),
    [VNACommonSequence] int NULL,
    [OCASSEMBLYMODULETest] bit NOT NULL DEFAULT (0),
    [OCASSEMBLYMODULESequence] int NULL,
    CONSTRAINT [PK_ModelSpecsJoin] PRIMARY KEY CLUSTERED ([ModelID], [SpecsID])
)
GO

CREATE TABLE [dbo].[ModelSpecsFilter] (
    [FilterID] int IDENTITY(1,1) NOT NULL,
    [MinSerialNumber] varchar(50) NULL,
    [MaxSerialNumber] varchar(50) NULL,
    CONSTRAINT [PK_ModelSpecsFilter] PRIMARY KEY CLUSTERED ([FilterID])
)
GO

CREATE TABLE [dbo].[TestAttributes] (
    [TaID] int IDENTITY(1,1) NOT NULL,
    [ModelID] int NOT NULL,
    [TestID] int NOT NULL,
    [TestKey] varchar(255) NOT NULL,
    [TestValue] varchar(max) NULL,
    [Strength] int NULL,
    [ReportOptionCode] varchar(255) NULL,
    CONSTRAINT [PK_TestAttributes] PRIMARY KEY CLUSTERED ([TaID])
)
GO

CREATE TABLE [dbo].[ExtReportDetail] (
    [ExtReportID] int IDENTITY(1,1) NOT NULL,
    [GroupTitle] varchar(255) NULL,
    [GroupSubTitle] varchar(255) NULL,
    [TestTitle] varchar(255) NULL,
    [MeasurementTitle] varchar(255) NULL,
    [ReportSequence] varchar(50) NULL,
    CONSTRAINT [PK_ExtReportDetail] PRIMARY KEY CLUSTERED ([ExtReportID])
)
GO

CREATE TABLE [dbo].[TestSetup] (
    [SetupID] int IDENTITY(1,1) NOT NULL,
    [SetupDescription] varchar(255) NULL,
    [Equipment] varchar(255) NULL,
    [Prompt] varchar(max) NULL,
    [Picture] varbinary(max) NULL,
    CONSTRAINT [PK_TestSetup] PRIMARY KEY CLUSTERED ([SetupID])
)
GO

CREATE TABLE [dbo].[TestSetupJoin] (
    [TestID] int NOT NULL,
    [SetupID] int NOT NULL,
    [SetupSequence] int NULL,
    CONSTRAINT [PK_TestSetupJoin] PRIMARY KEY CLUSTERED ([TestID], [SetupID])
)
GO

CREATE TABLE [dbo].[TestPointSet] (
    [SetID] int IDENTITY(1,1) NOT NULL,
    [TestID] int NOT NULL,
    CONSTRAINT [PK_TestPointSet] PRIMARY KEY CLUSTERED ([SetID])
)
GO

CREATE TABLE [dbo].[TestPoints] (
    [TestPointID] int IDENTITY(1,1) NOT NULL,
    [SetID] int NOT NULL,
    [TestPointSequence] int NULL,
    [Reported] bit NULL,
    [IsCurrent] bit NULL,
    [Parameter1] float NULL,
    [Parameter1Unit] varchar(50) NULL,
    [Parameter2] float NULL,
    [Parameter2Unit] varchar(50) NULL,
    [Parameter3] float NULL,
    [Parameter3Unit] varchar(50) NULL,
    [Parameter4] float NULL,
    [Parameter4Unit] varchar(50) NULL,
    [Parameter5] float NULL,
    [Parameter5Unit] varchar(50) NULL,
    [StringParameter] varchar(max) NULL,
    [StringParameterDescription] varchar(255) NULL,
    CONSTRAINT [PK_TestPoints] PRIMARY KEY CLUSTERED ([TestPointID])
)
GO

CREATE TABLE [dbo].[TestPointSetExtension] (
    [SetID] int NOT NULL,
    [Parameter1Description] varchar(255) NULL,
    [Parameter2Description] varchar(255) NULL,
    CONSTRAINT [PK_TestPointSetExtension] PRIMARY KEY CLUSTERED ([SetID])
)
GO

CREATE TABLE [dbo].[TestPointsExtension] (
    [TestPointID] int NOT NULL,
    [TestPointSpecDescription] varchar(255) NULL,
    [TestPointSpecUnits] varchar(50) NULL,
    [TestPointUncertainty] varchar(50) NULL,
    [TestPointUncertaintyUnit] varchar(50) NULL,
    [TestPointTestSpecLowerLimit] float NULL,
    [TestPointTestSpecUpperLimit] float NULL,
    [TestPointSalesSpecLowerLimit] float NULL,
    [TestPointSalesSpecUpperLimit] float NULL,
    CONSTRAINT [PK_TestPointsExtension] PRIMARY KEY CLUSTERED ([TestPointID])
)
GO

-- ---------------------------------------------------------------------------------------------
-- Results
-- ---------------------------------------------------------------------------------------------
CREATE TABLE [dbo].[StationList] (
    [StationID] int IDENTITY(1,1) NOT NULL,
    [Station] varchar(255) NULL,
    CONSTRAINT [PK_StationList] PRIMARY KEY CLUSTERED ([StationID])
)
GO

CREATE TABLE [dbo].[TesterList] (
    [TesterID] int IDENTITY(1,1) NOT NULL,
    [Tester] varchar(255) NULL,
    CONSTRAINT [PK_TesterList] PRIMARY KEY CLUSTERED ([TesterID])
)
GO

CREATE TABLE [dbo].[LibraryDetail] (
    [LibraryID] int IDENTITY(1,1) NOT NULL,
    [LibraryVersion] varchar(255) NULL,
    CONSTRAINT [PK_LibraryDetail] PRIMARY KEY CLUSTERED ([LibraryID])
)
GO

CREATE TABLE [dbo].[ProgramDetail] (
    [ProgramID] int IDENTITY(1,1) NOT NULL,
    [AMSVersion] varchar(255) NULL,
    CONSTRAINT [PK_ProgramDetail] PRIMARY KEY CLUSTERED ([ProgramID])
)
GO

CREATE TABLE [dbo].[FirmwareDetail] (
    [FirmwareID] int IDENTITY(1,1) NOT NULL,
    [FirmwareVersion] varchar(255) NULL,
    CONSTRAINT [PK_FirmwareDetail] PRIMARY KEY CLUSTERED ([FirmwareID])
)
GO

CREATE TABLE [dbo].[SessionDetail] (
    [SessionID] int IDENTITY(1,1) NOT NULL,
    [StationID] int NULL,
    [TesterID] int NULL,
    [LibraryID] int NULL,
    [ProgramID] int NULL,
    [FirmwareID] int NULL,
    CONSTRAINT [PK_SessionDetail] PRIMARY KEY CLUSTERED ([SessionID])
)
GO

CREATE TABLE [dbo].[Measurements] (
    [MeasurementID] int IDENTITY(1,1) NOT NULL,
    [ProductID] int NOT NULL,
    [SpecsID] int NOT NULL,
    [SessionID] int NULL,
    [DateRevised] datetime NOT NULL,
    [Result] float NULL,
    [Passed] bit NULL,
    [MoreTesting] bit NOT NULL DEFAULT (0),
    [AssetUsed] varchar(max) NULL,
    [MeasurementFile] varbinary(max) NULL,
    [TestTime] float NULL,
    [ResultLocation] float NULL,
    [ResultLocationDescription] varchar(255) NULL,
    [ResultDescription] varchar(255) NULL,
    [ResultUncertainty] varchar(50) NULL,
    CONSTRAINT [PK_Measurements] PRIMARY KEY CLUSTERED ([MeasurementID])
)
GO

CREATE TABLE [dbo].[TestPointResults] (
    [MeasurementID] int NOT NULL,
    [TestPointID] int NOT NULL,
    [Result] float NULL,
    [PassFlag] int NULL,
    CONSTRAINT [PK_TestPointResults] PRIMARY KEY CLUSTERED ([MeasurementID], [TestPointID])
)
GO

-- ---------------------------------------------------------------------------------------------
-- Assets and parts
-- ---------------------------------------------------------------------------------------------
CREATE TABLE [dbo].[AssetGroups] (
    [AssetGroupID] int IDENTITY(1,1) NOT NULL,
    [AssetGroup] varchar(255) NULL,
    CONSTRAINT [PK_AssetGroups] PRIMARY KEY CLUSTERED ([AssetGroupID])
)
GO

CREATE TABLE [dbo].[Assets] (
    [AssetID] int IDENTITY(1,1) NOT NULL,
    [AssetNumber] varchar(50) NULL,
    [AssetDescription] varchar(255) NULL,
    [AssetManufacturer] varchar(255) NULL,
    [AssetModel] varchar(255) NULL,
    [AssetSerialNumber] varchar(255) NULL,
    [AssetCalDueDate] datetime NULL,
    [AssetCalRequired] bit NULL,
    [CertificateType] int NULL,
    CONSTRAINT [PK_Assets] PRIMARY KEY CLUSTERED ([AssetID])
)
GO

CREATE TABLE [dbo].[MeasurementAssetJoin] (
    [MeasurementID] int NOT NULL,
    [AssetID] int NOT NULL,
    CONSTRAINT [PK_MeasurementAssetJoin] PRIMARY KEY CLUSTERED ([MeasurementID], [AssetID])
)
GO

CREATE TABLE [dbo].[AssetUsed] (
    [MeasurementID] int NOT NULL,
    [AssetNumber] varchar(50) NOT NULL
)
GO

CREATE TABLE [dbo].[Parts] (
    [PartID] int IDENTITY(1,1) NOT NULL,
    [Description] varchar(255) NULL,
    [PartNumber] varchar(50) NULL,
    CONSTRAINT [PK_Parts] PRIMARY KEY CLUSTERED ([PartID])
)
GO

CREATE TABLE [dbo].[PartHistory] (
    [PartHistoryID] int IDENTITY(1,1) NOT NULL,
    [PartID] int NOT NULL,
    [Version] varchar(50) NULL,
    [Current] bit NULL,
    [InTest] bit NULL,
    CONSTRAINT [PK_PartHistory] PRIMARY KEY CLUSTERED ([PartHistoryID])
)
GO

-- one key column, as every table the spec update (Transaction.GetListOfIdentifyingColumns) reads
CREATE TABLE [dbo].[ModelPartsJoin] (
    [ModelPartsJoinID] int IDENTITY(1,1) NOT NULL,
    [ModelID] int NOT NULL,
    [PartID] int NOT NULL,
    CONSTRAINT [PK_ModelPartsJoin] PRIMARY KEY CLUSTERED ([ModelPartsJoinID])
)
GO

-- ---------------------------------------------------------------------------------------------
-- Change log (TransactionWithLogging)
-- ---------------------------------------------------------------------------------------------
CREATE TABLE [dbo].[Log] (
    [LogID] int IDENTITY(1,1) NOT NULL,
    [UserName] varchar(255) NULL,
    [AppName] varchar(255) NULL,
    [Query] varchar(max) NULL,
    [QueryDate] datetime NULL,
    [TableName] varchar(255) NULL,
    [QueryOutput] varchar(max) NULL,
    CONSTRAINT [PK_Log] PRIMARY KEY CLUSTERED ([LogID])
)
GO

-- Values of the lookup tables the code names by enum (Adapter.TestListModifiers, TestFlow,
-- TestResultType, ProductStatus)
INSERT INTO [dbo].[TestListModifiers] ([TestListModID], [TestListModifier]) VALUES (1, 'Normal'), (2, 'RunAlways'), (3, 'GroupDependent'), (4, 'Initialization'), (5, 'OptionalTest')
GO
INSERT INTO [dbo].[TestFlow] ([TestFlowID], [FlowDescription], [Aggregate]) VALUES (1, 'Model1', 0), (2, 'Model2', 1)
GO
INSERT INTO [dbo].[ProductStatus] ([StatusID], [StatusDescription]) VALUES (1, 'Uninitialized'), (2, 'Production'), (4, 'Shipped'), (8, 'PreCal'), (16, 'MidCal'), (32, 'PostCal'), (64, 'CalCompleted'), (128, 'Abandoned'), (258, 'Hold'), (512, 'Engineering'), (1024, 'Demo'), (2048, 'Dummy'), (4096, 'Quarantine'), (8192, 'Evaluation'), (16384, 'Trade_In')
GO
INSERT INTO [dbo].[TestResultType] ([ResultTypeID], [ResultTypeDescription]) VALUES (1, 'PassFail'), (2, 'WorstCase'), (3, 'MeasurementFile'), (4, 'TestPoints'), (5, 'MeasurementFileOther'), (6, 'MeasurementFileMultiCols'), (7, 'MeasurementFileAggregate'), (8, 'Alignment'), (9, 'Calibration'), (10, 'Manufacturing'), (11, 'Operational')
GO
