-- MetadataSpatialGDB: one table for each table the program's SQL names, with the columns it
-- uses. Each key read back with SELECT Max(...) is an INTEGER PRIMARY KEY; the other key
-- columns are INTEGER so that the keys the program writes as text compare as numbers.

CREATE TABLE IDGeneral (RecordNum INTEGER PRIMARY KEY, ID_General_RecordID TEXT, Abstract, Purpose, Supplemental, Progress, UpdateFrequency, CitationID INTEGER, TimePeriodID INTEGER, ContactID INTEGER, SpatialDomainID INTEGER, AccessUseConstraintID INTEGER, SecurityID INTEGER, DataSetCredit, Native_Data_Env, DQ_General_RecordID INTEGER, DataOrganizationID INTEGER, SpatialRefenceID INTEGER, EntityAttributeInfoID INTEGER, DistributionInfoID INTEGER, MetadataReferenceID INTEGER);
CREATE TABLE IDSpatialDomain (SpatialDomainID INTEGER PRIMARY KEY, West_Bounding, East_Bounding, North_Bounding, South_Bounding, Left_Boundary, Right_Boundary, Top_Boundary, Bottom_Boundary);
CREATE TABLE IDBrowseGraphic (GraphicID INTEGER PRIMARY KEY, FileName, Description, FileType);
CREATE TABLE LinkIDGeneralIDBrowseGraphic (RecordNum INTEGER, GraphicID INTEGER);
CREATE TABLE LinkThesaurus (ThesaurusID INTEGER PRIMARY KEY, Thesaurus, ThesaurusType);
CREATE TABLE ThesaurusKeyword (KeywordID INTEGER PRIMARY KEY, Keyword);
CREATE TABLE LinkIDGeneralIDKeywords (RecordNum INTEGER, ThesaurusID INTEGER, KeywordID INTEGER, KeywordType);

CREATE TABLE SupSecurity (SecurityID INTEGER PRIMARY KEY, SecurityClassSystem, SecurityClass, HandlingDesc);
CREATE TABLE SupTimePeriod (TimePeriodID INTEGER PRIMARY KEY, CalendarDate, BeginDate, EndDate, Currentness);
CREATE TABLE SupAccessConstraints (AccessUseConstraintID INTEGER PRIMARY KEY, UseConstraint, AccessConstraint);
CREATE TABLE SupCitation (CitationID INTEGER PRIMARY KEY, Originator, PublicationDate, PublicationTime, Title, Edition, Format, SeriesName, IssueID, PublicationPlace, Publisher, Others, OnlineLinkages);
CREATE TABLE SupContact (ContactID INTEGER PRIMARY KEY, Contact_Person, Organization, StaffPosition, TDDPhone, FaxNumber, HoursOfService, ContactInstructions);
CREATE TABLE LinkContactAddress (AddressID INTEGER PRIMARY KEY, ContactID INTEGER, AddressType, Address, City, State, Postal, Country);
CREATE TABLE LinkContactPhone (PhoneID INTEGER PRIMARY KEY, ContactID INTEGER, Phone_Number);
CREATE TABLE LinkContactEmail (Email_ID INTEGER PRIMARY KEY, ContactID INTEGER, Email_Address);

CREATE TABLE DIOnlineOption (OnlineOptionID INTEGER PRIMARY KEY, NetworkAddress, AccessInstructions, OnlineCompOperatingSys);
CREATE TABLE DIOfflineOption (OfflineOptionID INTEGER PRIMARY KEY, Media, RecordingDensity, DensityUnits, RecordingFormat, CompatibilityInfo);
CREATE TABLE DIDigitalForm (DigitalFormID INTEGER PRIMARY KEY, FormatName, Version, VersionDate, Specification, InfoContent, FileDecompTech, TransferSize, OnlineOptionID INTEGER, OfflineOptionID INTEGER);
CREATE TABLE DIStandardOrderProcess (StandardOrderProcessID INTEGER PRIMARY KEY, NonDigitalFormDescription, DigitalFormID INTEGER, Fees, OrderingInstructions, TurnAround);
CREATE TABLE DIGeneral (DistributionInfoID INTEGER PRIMARY KEY, ResourceDescription, DistributionLiability, StandardOrderProcessID INTEGER, CustomOrderProcess, TechnicalPrerequisites, TimePeriodID INTEGER);
CREATE TABLE LinkTableDIContact (DistributionInfoID INTEGER, ContactID INTEGER);

CREATE TABLE PVObject (PVObject_RecordID INTEGER PRIMARY KEY, PointVectorObjectType, PointVectorObjectCount, RasterObjectType, RowCount, ColumnCount, VerticalCount);
CREATE TABLE DOGeneral (DataOrganizationID INTEGER PRIMARY KEY, IndirectSpatialRef, DirectSpatialRef);
CREATE TABLE LinkDOGeneralPVObject (DataOrganizationID INTEGER, PVObject_RecordID INTEGER);

CREATE TABLE MRExtensions (MR_Extensions_RecordID INTEGER PRIMARY KEY, Online_Linkage, ProfileName);
CREATE TABLE MRGeneral (MetadataReferenceID INTEGER PRIMARY KEY, MetadataDate, ReviewDate, FutureReviewDate, ContactID INTEGER, MetadataStandardName, MetadataVersion, MetadataTimeConvention, AccessConstraintID INTEGER, SecurityID INTEGER);
CREATE TABLE LinkMRExtensions (MetadataReferenceID INTEGER, MR_Extensions_RecordID INTEGER);

CREATE TABLE EAGeneral (EntityAttributeInfoID INTEGER PRIMARY KEY, EntityAttributeOverview);
CREATE TABLE EAEntity (EA_Entity_RecordID INTEGER PRIMARY KEY, EntityTypeLabel, EntityTypeDef, EntityTypeDefSource);
CREATE TABLE LinkEAEntity (EntityAttributeInfoID INTEGER, EA_Entity_RecordID INTEGER);
CREATE TABLE EAAttribute (EA_Attribute_RecordID INTEGER PRIMARY KEY, Attriblabel, AttribDef, AttribDefSource, AttribType, AttribWidth);
CREATE TABLE LinkEAAttribute (EntityAttributeInfoID INTEGER, EA_Attribute_RecordID INTEGER);
CREATE TABLE EnumeratedDomain (EnuDomainID INTEGER PRIMARY KEY, DomainValue, DomainValueDef, DomainValueDefSource);
CREATE TABLE RangeDomain (RangeDomainID INTEGER PRIMARY KEY, RangeDomainMin, RangeDomainMax, Units, MeasurementRes);
CREATE TABLE LinkAttributeDomain (EA_Attribute_RecordID INTEGER, EnuDomainID INTEGER, RangeDomainID INTEGER, UnrepresentableDomain);

CREATE TABLE DQGeneral (DQ_General_RecordID INTEGER PRIMARY KEY, AttribAccuracyReport, LogicalConsistencyReport, CompletenessReport, HorizAccuracyReport, VerticalPositionalReport, CloudCover);
CREATE TABLE DQProcesses (ProcessID INTEGER PRIMARY KEY, Description, SourceUsedAbbrev, DateOfProcess, TimeOfProcess, CiteProducedAbbrev, ContactID INTEGER);
CREATE TABLE DQSourceInfo (SourceInfo_RecordID INTEGER PRIMARY KEY, CitationID INTEGER, SourceScale, SourceMedia, TimePeriodID INTEGER, SourceCiteAbbrev, SourceContribution);
CREATE TABLE LinkDQGeneralProcesses (DQ_General_RecordID INTEGER, ProcessID INTEGER);
CREATE TABLE LinkDQGeneralSource (DQ_General_RecordID INTEGER, SourceInfo_RecordID INTEGER);

CREATE TABLE SRGeneral (SpatialReferenceID INTEGER PRIMARY KEY, ProjCoorSysName, GeoCoorSysName, MapProjName, GCSID INTEGER, PCEncodingMethod, Abscissa_Res, Ordinate_Res, Planar_Units, GeodeticID INTEGER, VertCSID INTEGER);
CREATE TABLE GeodeticModel (GeodeticID INTEGER PRIMARY KEY, HorizDatumName, EllipsoidName, Semi_MajorAxis, FlatteningRatio);
CREATE TABLE SRVertCS (VertCSID INTEGER PRIMARY KEY, AltitudeDatum, AltitudeRes, AltitudeUnit, AltitudeEncode, DepthDatum, DepthRes, DepthUnits, DepthEncode);
CREATE TABLE SRGCS (GCSID INTEGER PRIMARY KEY, GCSName, OtherGSDef, EMID INTEGER, UTMID INTEGER, SPCSID INTEGER, UPSID INTEGER, ARCCSID INTEGER);
CREATE TABLE EncodingMethod (EMID INTEGER PRIMARY KEY, StandardParallel, LongitudeCentMer, LatitudeProjOrig, ScaleFactorCentMer, FalseEasting, FalseNorthing);
CREATE TABLE UniversalTranMercator (UTMID INTEGER PRIMARY KEY, UTMZoneNumber);
CREATE TABLE ObliqueMercator (OMID INTEGER PRIMARY KEY, ScaleFactorCentLine, AzimuthalAngle, AzimuthPtLong, ObliqueLineLatitude, ObliqueLineLongitude);
CREATE TABLE StatePlaneCS (SPCSID INTEGER PRIMARY KEY, OMID INTEGER, ZoneIdentifier);
CREATE TABLE UniversalPolarStereo (UPSID INTEGER PRIMARY KEY, StraightVerLongPole, ScaleFactorProjOrg, ZoneIdentifier);
CREATE TABLE ARCCS (ARCCSID INTEGER PRIMARY KEY, ZoneIdentifier);
