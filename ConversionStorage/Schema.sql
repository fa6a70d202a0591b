-- Destination "Document Pro" database: the tables and columns that ConversionStorage's providers
-- and PelneVan's SQL name. Keys are identities; a column is NULL where some code writes NULL or
-- leaves it out. Where two given statements name a column or table differently, both exist.

CREATE TABLE Departments (DepartmentID int IDENTITY(1,1) PRIMARY KEY, DisplayName varchar(100) NOT NULL);

CREATE TABLE Options (OptionKey varchar(50) NOT NULL, OptionValue varchar(255) NULL);

CREATE TABLE Documents (DocID int IDENTITY(1,1) PRIMARY KEY, DocNumber varchar(20) NOT NULL, DepartmentID int NOT NULL,
  DocumentDate datetime NULL, RecordDateTime datetime NOT NULL, Pages int NOT NULL, CustomerID int NOT NULL, Notes varchar(max) NULL,
  Consideration money NULL, UCCDesc varchar(255) NULL, ReturnTo varchar(100) NULL, ReturnAdd1 varchar(100) NULL, ReturnAdd2 varchar(100) NULL,
  ReturnCity varchar(50) NULL, ReturnState varchar(50) NULL, ReturnZip varchar(20) NULL, DateReturned datetime NULL, FileNumber varchar(50) NULL,
  CreateDateTime datetime NULL, CreatorID int NULL, LastModDateTime datetime NULL, LastModID int NULL, ReceivedFrom varchar(100) NULL,
  Paid money NULL, ReleasedBy varchar(100) NULL, Exempt bit NULL, Charged bit NULL, TitleNumber varchar(50) NULL, ValidatedDate datetime NULL,
  eVendorID int NULL, ReceiptID int NULL, eRecorded bit NULL, PrintReturnLabel bit NULL, oldDocNumber varchar(50) NULL);

CREATE TABLE Instruments (InstrumentID int IDENTITY(1,1) PRIMARY KEY, Name varchar(100) NOT NULL, Code varchar(50) NULL, BookTypeID int NULL,
  Party1 varchar(50) NULL, Party2 varchar(50) NULL, IsDocumentType bit NULL, Active bit NULL, CanRelease bit NULL, Restricted bit NULL,
  ShowMainTab bit NULL, ShowFeeTab bit NULL, ShowRelatingTab bit NULL, ShowLegalsTab bit NULL, ShowExtendedTab bit NULL, ShowAssessorTab bit NULL,
  ShowCollateralTab bit NULL, FeeStructureID int NULL, FieldGroupID int NULL, DocLabel varchar(100) NULL, DocLabel2 varchar(100) NULL,
  LienSearch bit NULL, WorkflowSchemaID int NULL, SalesReport bit NULL, eRecord bit NULL, MortgageRegistration bit NULL, PT55 bit NULL,
  HasLabelsDefined bit NULL, ExportToiDoc bit NULL, FileNumberGroupID int NULL, eRecordingSchemaID int NULL);

CREATE TABLE DocInstruments (DocInstrumentID int IDENTITY(1,1) PRIMARY KEY, DocID int NOT NULL, InstrumentID int NOT NULL,
  Book varchar(20) NULL, Page varchar(20) NULL, IsPrimary bit NULL);

CREATE TABLE EventLog (EventID int IDENTITY(1,1) PRIMARY KEY, Title varchar(100) NULL, UserID int NULL, EventDateTime datetime NULL,
  Details varchar(max) NULL, ItemType int NULL, ItemID int NULL, Workstation varchar(50) NULL, DueDateTime datetime NULL,
  WorkflowTaskID int NULL, EntryDateTime datetime NULL);

CREATE TABLE Images (ImageID int IDENTITY(1,1) PRIMARY KEY, DocID int NOT NULL, RelativePath varchar(255) NULL, FileName varchar(255) NULL,
  PageNumber int NULL, ImageTypeID int NULL);

CREATE TABLE Legals (LegalID int IDENTITY(1,1) PRIMARY KEY, DocID int NOT NULL, CityID int NULL, SubdivisionID int NULL, Block varchar(50) NULL,
  Lot varchar(50) NULL, Twp varchar(20) NULL, Rge varchar(20) NULL, Sec varchar(20) NULL, Legal varchar(max) NULL, LegalCompare bigint NULL,
  Notes varchar(max) NULL, Custom1 varchar(100) NULL, Custom2 varchar(100) NULL, Custom3 varchar(100) NULL, SurveyName varchar(100) NULL,
  Sort int NULL, Page int NULL, AbstractNumber int NULL);

CREATE TABLE Parties (PartyID int IDENTITY(1,1) PRIMARY KEY, DocID int NOT NULL, PartyName varchar(100) NULL, PartyType int NOT NULL, SortOrder int NULL);

CREATE TABLE PartyAddresses (PartyID int NOT NULL, Address1 varchar(100) NULL, Address2 varchar(100) NULL, City varchar(50) NULL,
  State varchar(50) NULL, Zip varchar(20) NULL);

CREATE TABLE PartyLookups (ID int IDENTITY(1,1) PRIMARY KEY, PartyName varchar(100) NULL, Address1 varchar(100) NULL, Address2 varchar(100) NULL,
  City varchar(50) NULL, State varchar(50) NULL, Zip varchar(20) NULL, PartyCode varchar(50) NULL);

CREATE TABLE PartyLookup (ID int IDENTITY(1,1) PRIMARY KEY, PartyName varchar(100) NULL, Address1 varchar(100) NULL, Address2 varchar(100) NULL,
  City varchar(50) NULL, State varchar(50) NULL, Zip varchar(20) NULL, PartyCode varchar(50) NULL);

CREATE TABLE Customers (CustomerID int IDENTITY(1,1) PRIMARY KEY, [Name] varchar(100) NULL, Address1 varchar(100) NULL, Address2 varchar(100) NULL,
  City varchar(50) NULL, State varchar(50) NULL, Zip varchar(20) NULL, Phone varchar(30) NULL, Fax varchar(30) NULL, Email varchar(100) NULL,
  Credit bit NULL, Debit bit NULL, Limit money NULL, Active bit NULL, AccountType int NULL, PrintReturnLabels bit NULL, ExternalID varchar(50) NULL,
  Contact varchar(100) NULL, Notes varchar(max) NULL);

CREATE TABLE Receipts (ReceiptID int IDENTITY(1,1) PRIMARY KEY, CashDrawerID int NULL, ReceiptNumber varchar(20) NOT NULL, Type int NULL, UserID int NULL,
  ReceiptDateTime datetime NULL, Memo varchar(max) NULL, CustomerID int NULL, CustomerName varchar(100) NULL, CustomerAdd1 varchar(100) NULL,
  CustomerAdd2 varchar(100) NULL, CustomerCity varchar(50) NULL, CustomerState varchar(50) NULL, CustomerZip varchar(20) NULL,
  ReturnName varchar(100) NULL, ReturnAdd1 varchar(100) NULL, ReturnAdd2 varchar(100) NULL, ReturnCity varchar(50) NULL,
  ReturnState varchar(50) NULL, ReturnZip varchar(20) NULL, Void bit NULL, Printed bit NULL, Changed bit NULL, CreateDateTime datetime NULL,
  eRecorded bit NULL, eVendorID int NULL, epackageID int NULL);

CREATE TABLE ReceiptItems (ReceiptItemID int IDENTITY(1,1) PRIMARY KEY, ReceiptID int NOT NULL, DocID int NULL, InstrumentID int NULL,
  Description varchar(255) NULL, ChargeTotal money NULL, SortOrder int NULL, DepartmentID int NULL);

CREATE TABLE Transactions (TransactionID int IDENTITY(1,1) PRIMARY KEY, ReceiptID int NULL, ReceiptItemID int NULL, DocumentID int NULL,
  Amount money NULL, PaymentType varchar(20) NULL, AccountID int NULL, FeeItemID int NULL, RefTransID int NULL, PaymentReference varchar(100) NULL,
  POAReceiptID int NULL, TransactionType int NULL, Void bit NULL);

CREATE TABLE RelatedDocs (RelatedDocID int NULL, DocID int NULL, RelationID int NULL, RelatedDocNumber varchar(20) NULL, RelatedBook varchar(20) NULL,
  RelatedPage varchar(20) NULL, PartialRelease bit NULL, FullRelease bit NULL, Released bit NULL, SortOrder int NULL);

CREATE TABLE Subdivisions (SubdivisionID int IDENTITY(1,1) PRIMARY KEY, SubdivisionName varchar(100) NULL, SubCode varchar(50) NULL, CityID int NULL,
  Description varchar(255) NULL, Twp varchar(20) NULL, Rge varchar(20) NULL, Sec varchar(20) NULL, Condo bit NULL, JurisdictionID int NULL);

CREATE TABLE Users (UserID int IDENTITY(1,1) PRIMARY KEY, UserName varchar(50) NOT NULL, FullName varchar(100) NULL, Password varchar(100) NULL,
  CashDrawerID int NULL, Active bit NULL, Internal bit NULL, RequireReceiptLogin bit NULL, WorkflowEnabled bit NULL, LockDeptFilter bit NULL);

CREATE TABLE Cities (CityID int IDENTITY(1,1) PRIMARY KEY, CityName varchar(100) NULL, CityCode varchar(50) NULL);

CREATE TABLE States (StateID int IDENTITY(1,1) PRIMARY KEY, Abbreviation varchar(2) NULL, StateName varchar(50) NULL);

CREATE TABLE Collateral (DocID int NOT NULL, [Year] int NULL, Make varchar(50) NULL, VIN varchar(50) NULL, Notes varchar(max) NULL);

CREATE TABLE AssessorNumbers (DocID int NOT NULL, AssessorNumber varchar(50) NULL, FromReceipt bit NULL);

CREATE TABLE MarriageLicenses (LicenseID int IDENTITY(1,1) PRIMARY KEY, LicenseNumber varchar(20) NULL, ApplicationDate datetime NULL,
  MarriageDate datetime NULL, IssuedBy int NULL, IssuedByTitle varchar(100) NULL, IssuedByCounty varchar(50) NULL, IssueDate datetime NULL,
  CeremonyCounty varchar(50) NULL, MarriageLocation varchar(100) NULL, CeremonyCity varchar(50) NULL, RecordedDate datetime NULL,
  RecordedByTitle varchar(100) NULL, ResidenceStreet varchar(100) NULL, ResidenceCity varchar(50) NULL, ResidenceState int NULL,
  ResidenceZip varchar(20) NULL, PrintStats bit NULL, DocID int NULL, ReceiptID int NULL, CeremonyType varchar(50) NULL,
  AreApplicantsRelated bit NULL, HowRelated varchar(100) NULL, RecordedDocID int NULL);

CREATE TABLE MarriageParties (MarriagePartyID int IDENTITY(1,1) PRIMARY KEY, LicenseID int NOT NULL, Type int NOT NULL, FirstName varchar(50) NULL,
  MiddleName varchar(50) NULL, LastName varchar(50) NULL, MaidenName varchar(50) NULL, SSN varchar(20) NULL, Street varchar(100) NULL,
  City varchar(50) NULL, State int NULL, Zip varchar(20) NULL, POB int NULL, DOB datetime NULL, DateEnded datetime NULL, Education int NULL,
  ProofTypeID int NULL, BirthPlace varchar(100) NULL, CourtType varchar(50) NULL, PrevEndReasonID int NULL, PrevMarriageLocation varchar(100) NULL,
  ProofDescription varchar(100) NULL, BirthName varchar(100) NULL, County varchar(50) NULL, RaceID int NULL, MarriageCount int NULL,
  AltFirstName varchar(50) NULL, AltMiddleName varchar(50) NULL, AltLastName varchar(50) NULL, HasFelonyConviction bit NULL, FelonyLocation varchar(100) NULL);

CREATE TABLE MarriagePartyParents (ParentID int IDENTITY(1,1) PRIMARY KEY, PartyID int NOT NULL, FirstName varchar(50) NULL, MiddleName varchar(50) NULL,
  LastName varchar(50) NULL, FullName varchar(150) NULL, City varchar(50) NULL, State int NULL, Type int NOT NULL, Location varchar(100) NULL,
  POB int NULL, MaidenName varchar(50) NULL, Address varchar(100) NULL, Zip varchar(20) NULL);

CREATE TABLE MarriageEndReasons (EndReasonID int IDENTITY(1,1) PRIMARY KEY, Reason varchar(100) NULL, Active bit NULL);

CREATE TABLE MarriageRaces (RaceID int IDENTITY(1,1) PRIMARY KEY, Race varchar(100) NULL, Active bit NULL);

CREATE TABLE MarriageWitnesses (WitnessID int IDENTITY(1,1) PRIMARY KEY, LicenseID int NOT NULL, Name varchar(100) NULL, Type int NOT NULL,
  Title varchar(100) NULL, Street varchar(100) NULL, CredentialsRecorded varchar(255) NULL);
