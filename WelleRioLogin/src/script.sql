-- =====================================================================
-- script.sql  --  welleRio database schema, run by the database wizard
-- (AltaVik WelvoNex.CreateNewDatabase) on a newly created database.
-- The wizard sends this whole file as ONE SqlCommand batch: no GO.
-- * Identity keys are the first column (the insert handlers write
--   @@IDENTITY into DataRow column 0 of "SELECT * FROM <table>").
-- * Yes/No flags are int 0/1 (read as .ToString = "1"), never bit.
-- * text = memo fields.
-- * mntUser.mntUserId is the person's id (mntPersonnel.mntPersonId), not an identity.
-- * mntParams is not created here: the login creates and seeds it
--   itself (modWelleRioLogin.PopulateMailSettings).
-- =====================================================================

-- ---------------------------------------------------------------------
-- mntConfiguration  -- single row, read by SELECT *, updated without WHERE
-- ---------------------------------------------------------------------
CREATE TABLE mntConfiguration (
    mntLicenceKey        varchar(50)   NULL,      -- 22-char encrypted key; 'NONE' = no licence entered; '' => app aborts (LK092)
    mntLicenceCompany    varchar(100)  NULL,      -- UI MaxLength 30
    mntDatabaseVersion   varchar(20)   NULL,      -- must equal exe "Major.Minor"
    mntSubProgProjects   int           NULL CONSTRAINT DF_mntConfiguration_SubProg DEFAULT (0)  -- "1" = nested sub-projects
);
-- ---------------------------------------------------------------------
-- mntPersonnel  -- identity first (MainKey handler); also the source of the
-- in-memory reference table "mntPersonnel" (ID, Desc, Rate, Email, Initials)
-- ---------------------------------------------------------------------
CREATE TABLE mntPersonnel (
    mntPersonId              int IDENTITY(1,1) NOT NULL CONSTRAINT PK_mntPersonnel PRIMARY KEY,
    mntPersonSurname         varchar(50)   NULL,
    mntPersonForenames       varchar(50)   NULL,
    mntPersonReportInitials  varchar(30)   NULL,
    mntPersonTitle           varchar(30)   NULL,
    mntPersonNotes           text          NULL,   -- memo (UI 500)
    mntPersonAddress         text          NULL,   -- memo (UI 200)
    mntPersonTelOffice       varchar(20)   NULL,
    mntPersonTelHome         varchar(20)   NULL,
    mntPersonFax             varchar(20)   NULL,
    mntPersonMobile          varchar(20)   NULL,
    mntPersonEmail           varchar(100)  NULL,
    mntPersonCompany         varchar(100)  NULL,
    mntPersonDepartment      varchar(100)  NULL,
    mntPersonJobTitle        varchar(100)  NULL,
    mntPersonExternal        int           NULL CONSTRAINT DF_mntPersonnel_External   DEFAULT (0),
    mntPersonManagement      int           NULL CONSTRAINT DF_mntPersonnel_Management DEFAULT (0),
    mntPersonRetired         int           NULL CONSTRAINT DF_mntPersonnel_Retired    DEFAULT (0),
    mntPersonInternalRate    money         NULL CONSTRAINT DF_mntPersonnel_Rate       DEFAULT (0),
    mntPersonModifiedDate    datetime      NULL,
    mntPersonModifiedBy      int           NULL
);

-- ---------------------------------------------------------------------
-- mntUser  -- key is NOT an identity: mntUserId = mntPersonnel.mntPersonId
-- (User.Update sets mntUserId explicitly on insert; joins u.mntUserId = p.mntPersonId)
-- ---------------------------------------------------------------------
CREATE TABLE mntUser (
    mntUserId            int           NOT NULL CONSTRAINT PK_mntUser PRIMARY KEY,
    mntUserName          varchar(50)   NULL,      -- login name (WHERE mntUserName = '...', CI)
    mntUserDisplayName   varchar(150)  NULL,
    mntUserPassword      varchar(50)   NULL,      -- plain text, compared in VB
    mntUserAccess        int           NULL CONSTRAINT DF_mntUser_Access   DEFAULT (1),  -- 0 Admin, 1 General, 2 Read only
    mntUserLevel         int           NULL CONSTRAINT DF_mntUser_Level    DEFAULT (0),  -- 1 = restricted (mntUserAccess rows apply)
    mntUserDisabled      int           NULL CONSTRAINT DF_mntUser_Disabled DEFAULT (0),  -- "1" = disabled
    mntUserModifiedDate  datetime      NULL,
    mntUserModifiedBy    int           NULL
);

-- ---------------------------------------------------------------------
-- mntUserAccess  -- insert-only through SqlCommandBuilder (after a DELETE);
-- no key column is referenced anywhere (a surrogate identity could be added)
-- ---------------------------------------------------------------------
CREATE TABLE mntUserAccess (
    mntUserId               int           NOT NULL,
    mntUserAccessType       varchar(10)   NULL,   -- 'ORG','PRG','PRJ','INI'
    mntUserAccessItemId     int           NULL,
    mntUserAccessItemTable  varchar(10)   NULL,   -- written as 'Y'
    mntUserAccessLevel      int           NULL,   -- written as 1
    mntUserAccessLevelAll   int           NULL    -- written as 1
);

-- ---------------------------------------------------------------------
-- mntAuditTrail  -- insert-only through SqlCommandBuilder ("WHERE 1=0" probe)
-- ---------------------------------------------------------------------
CREATE TABLE mntAuditTrail (
    mntAuditId         int IDENTITY(1,1) NOT NULL CONSTRAINT PK_mntAuditTrail PRIMARY KEY,
    mntAuditItemType   varchar(10)    NULL,   -- 'MNT','PRG','PRJ','ORG','MTG'
    mntAuditItemID     int            NULL,
    mntAuditChildID    int            NULL,
    mntAuditExtraID    int            NULL,
    mntAuditTable      varchar(50)    NULL,   -- table name text, e.g. 'mtgMeetingActions'
    mntAuditAction     varchar(10)    NULL,   -- 'A','U','D'
    mntAuditDetails    varchar(1000)  NULL,   -- up to ~430 chars observed (document name 400)
    mntAuditDateTime   datetime       NULL,   -- !null-unsafe (CDate in audit viewer)
    mntAuditUserId     int            NULL
);

-- ---------------------------------------------------------------------
-- orgOrganisation  -- identity first (MainKey handler); XML mode reads
-- columns 0..4 by position: id, name, code, parent, disabled
-- ---------------------------------------------------------------------
CREATE TABLE orgOrganisation (
    orgOrganisationId     int IDENTITY(1,1) NOT NULL CONSTRAINT PK_orgOrganisation PRIMARY KEY,
    orgOrganisationName   varchar(255)  NULL,
    orgOrganisationCode   varchar(50)   NULL,
    orgParentOrgID        int           NULL CONSTRAINT DF_orgOrganisation_Parent   DEFAULT (0),  -- 0 = root
    orgDisabled           int           NULL CONSTRAINT DF_orgOrganisation_Disabled DEFAULT (0),  -- !null-unsafe (Item(...) = 1)
    orgOrganisationNotes  text          NULL,
    orgModifiedDate       datetime      NULL,
    orgModifiedBy         int           NULL
);

-- ---------------------------------------------------------------------
-- prgProgramme  -- identity first (MainKey handler)
-- ---------------------------------------------------------------------
CREATE TABLE prgProgramme (
    prgProgrammeId               int IDENTITY(1,1) NOT NULL CONSTRAINT PK_prgProgramme PRIMARY KEY,
    prgProgrammeName             varchar(255)  NULL,
    prgProgrammeCode             varchar(50)   NULL,
    prgProgDisabled              int           NULL CONSTRAINT DF_prgProgramme_Disabled  DEFAULT (0),
    prgProgParentOrgID           int           NULL CONSTRAINT DF_prgProgramme_ParentOrg DEFAULT (0),
    prgProgSubProgramme          int           NULL CONSTRAINT DF_prgProgramme_Sub       DEFAULT (0),
    prgProgParentProgID          int           NULL CONSTRAINT DF_prgProgramme_ParentPrg DEFAULT (0),
    prgProgrammeStatus           int           NULL,
    prgProgPercentComplete       decimal(9,2)  NULL,
    prgProgrammeManager          int           NULL,   -- mntPersonId
    prgProgrammeDirector         int           NULL,   -- mntPersonId
    prgProgrammeFunding          int           NULL,
    prgProgFundingDetails        varchar(255)  NULL,
    prgProgPhases                int           NULL,
    prgProgStartDate             datetime      NULL,
    prgProgTargetDate            datetime      NULL,
    prgProgForecastDate          datetime      NULL,
    prgProgActualCompDate        datetime      NULL,
    prgProgAnticipatedStartDate  datetime      NULL,
    prgProgAnticipatedCompDate   datetime      NULL,
    prgProgBudget                money         NULL CONSTRAINT DF_prgProgramme_Budget      DEFAULT (0),  -- !null-unsafe (CDec)
    prgProgBudgetCurrency        int           NULL CONSTRAINT DF_prgProgramme_Currency    DEFAULT (0),
    prgProgCostToDate            money         NULL CONSTRAINT DF_prgProgramme_CostToDate  DEFAULT (0),
    prgProgCostExpected          money         NULL CONSTRAINT DF_prgProgramme_CostExp     DEFAULT (0),
    prgProgCostActual            money         NULL CONSTRAINT DF_prgProgramme_CostAct     DEFAULT (0),
    prgProgBenefitExpected       money         NULL CONSTRAINT DF_prgProgramme_BenefitExp  DEFAULT (0),
    prgProgBenefitActual         money         NULL CONSTRAINT DF_prgProgramme_BenefitAct  DEFAULT (0),
    prgProgEffort                decimal(18,2) NULL CONSTRAINT DF_prgProgramme_Effort      DEFAULT (0),
    prgProgBackground            text          NULL,
    prgProgNotes                 text          NULL,
    prgProgEssential             int           NULL CONSTRAINT DF_prgProgramme_Essential DEFAULT (0),
    prgProgOverallRAG            varchar(10)   NULL,   -- 'R','A','G'
    prgProgTimescaleRAG          varchar(10)   NULL,
    prgProgBudgetRAG             varchar(10)   NULL,
    prgProgQualityRAG            varchar(10)   NULL,
    prgProgPriorityFactor        varchar(10)   NULL,   -- 'H','M','L' (or '0')
    prgProgTechnicalFactor       int           NULL,
    prgProgRiskFactor            int           NULL,
    prgProgImportanceFactor      int           NULL,
    prgProgModifiedDate          datetime      NULL,   -- optimistic-concurrency stamp (server time)
    prgProgModifiedBy            int           NULL
);

-- ---------------------------------------------------------------------
-- prjProject  -- projects AND initiatives (prjProjectInitiative = 1);
-- identity first (MainKey handler)
-- ---------------------------------------------------------------------
CREATE TABLE prjProject (
    prjProjectId                    int IDENTITY(1,1) NOT NULL CONSTRAINT PK_prjProject PRIMARY KEY,
    prjProjectName                  varchar(255)  NULL,
    prjProjectCode                  varchar(50)   NULL,
    prjProjectDisabled              int           NULL CONSTRAINT DF_prjProject_Disabled   DEFAULT (0),
    prjProjectInitiative            int           NULL CONSTRAINT DF_prjProject_Initiative DEFAULT (0),  -- queried "= 1" / "IS NULL OR =0"
    prjProjectParentProgID          int           NULL CONSTRAINT DF_prjProject_ParentPrg  DEFAULT (0),
    prjProjectParentOrgID           int           NULL CONSTRAINT DF_prjProject_ParentOrg  DEFAULT (0),
    prjProjectParentProjectID       int           NULL CONSTRAINT DF_prjProject_ParentPrj  DEFAULT (0),
    prjProjectSubProject            int           NULL CONSTRAINT DF_prjProject_Sub        DEFAULT (0),
    prjProjectStatus                int           NULL,
    prjProjectPercentComplete       decimal(9,2)  NULL,
    prjProjectManager               int           NULL,   -- mntPersonId
    prjProjectDirector              int           NULL,   -- mntPersonId
    prjProjectFunding               int           NULL,
    prjProjectFundingDetails        varchar(255)  NULL,
    prjProjectPhase                 int           NULL,
    prjProjectStartDate             datetime      NULL,
    prjProjectTargetDate            datetime      NULL,
    prjProjectForecastDate          datetime      NULL,
    prjProjectActualCompDate        datetime      NULL,
    prjProjectAnticipatedStartDate  datetime      NULL,
    prjProjectAnticipatedCompDate   datetime      NULL,
    prjProjectBudget                money         NULL CONSTRAINT DF_prjProject_Budget      DEFAULT (0),
    prjProjectBudgetCurrency        int           NULL CONSTRAINT DF_prjProject_Currency    DEFAULT (0),
    prjProjectCostToDate            money         NULL CONSTRAINT DF_prjProject_CostToDate  DEFAULT (0),
    prjProjectCostToDateOverride    int           NULL CONSTRAINT DF_prjProject_CostOvr     DEFAULT (0),
    prjProjectCostExpected          money         NULL CONSTRAINT DF_prjProject_CostExp     DEFAULT (0),
    prjProjectCostActual            money         NULL CONSTRAINT DF_prjProject_CostAct     DEFAULT (0),
    prjProjectBenefitExpected       money         NULL CONSTRAINT DF_prjProject_BenefitExp  DEFAULT (0),
    prjProjectBenefitActual         money         NULL CONSTRAINT DF_prjProject_BenefitAct  DEFAULT (0),
    prjProjectEffortInitial         decimal(18,2) NULL CONSTRAINT DF_prjProject_EffInit     DEFAULT (0),
    prjProjectEffortForecast        decimal(18,2) NULL CONSTRAINT DF_prjProject_EffFc       DEFAULT (0),
    prjProjectEffortToDate          decimal(18,2) NULL CONSTRAINT DF_prjProject_EffTd       DEFAULT (0),
    prjProjectEffortActual          decimal(18,2) NULL CONSTRAINT DF_prjProject_EffAct      DEFAULT (0),
    prjProjectBackground            text          NULL,
    prjProjectNotes                 text          NULL,
    prjProjectAim                   text          NULL,
    prjProjectDependencyNotes       text          NULL,
    prjProjectPlan                  int           NULL CONSTRAINT DF_prjProject_Plan      DEFAULT (0),
    prjProjectPlanFile              varchar(1000) NULL,
    prjProjectEssential             int           NULL CONSTRAINT DF_prjProject_Essential DEFAULT (0),
    prjProjectOverallRAG            varchar(10)   NULL,
    prjProjectTimescaleRAG          varchar(10)   NULL,
    prjProjectBudgetRAG             varchar(10)   NULL,
    prjProjectQualityRAG            varchar(10)   NULL,
    prjProjectPriorityFactor        varchar(10)   NULL,
    prjProjectTechnicalFactor       int           NULL,
    prjProjectRiskFactor            int           NULL,
    prjProjectImportanceFactor      int           NULL,
    prjProjectModifiedDate          datetime      NULL,
    prjProjectModifiedBy            int           NULL
);

-- ---------------------------------------------------------------------
-- mtgMeetingSequence  -- identity first (MainKey handler); the insert row
-- carries mtgMeetingSequenceId = 0, so the identity flag must be reported
-- to SqlCommandBuilder (it then leaves the column out of the INSERT)
-- ---------------------------------------------------------------------
CREATE TABLE mtgMeetingSequence (
    mtgMeetingSequenceId       int IDENTITY(1,1) NOT NULL CONSTRAINT PK_mtgMeetingSequence PRIMARY KEY,
    mtgMeetingLevel            varchar(10)   NULL,   -- 'ORG','PRG','SPG','PRJ','SPJ','INI'
    mtgMeetingLevelId          int           NULL CONSTRAINT DF_mtgMeetingSequence_LevelId DEFAULT (0),  -- !null-unsafe
    mtgMeetingTitle            varchar(100)  NULL,
    mtgMeetingPurpose          text          NULL,   -- memo (UI 2000)
    mtgMeetingDefaultVenue     varchar(100)  NULL,
    mtgMeetingFrequency        varchar(10)   NULL,   -- 'D','W','F','M','Q','B','A','T'
    mtgMeetingDay              int           NULL,
    mtgMeetingDateDesc         varchar(100)  NULL,
    mtgMeetingInitialDateTime  datetime      NULL,
    mtgSequenceDisabled        int           NULL CONSTRAINT DF_mtgMeetingSequence_Disabled DEFAULT (0),  -- written as '1'/'0'
    mtgMeetingModifiedDate     datetime      NULL,
    mtgMeetingModifiedBy       int           NULL
);

-- ---------------------------------------------------------------------
-- mtgMeetingMinutes  -- one row per meeting; new rows are sent with
-- mtgMeetingId = 0, so it must be an identity
-- ---------------------------------------------------------------------
CREATE TABLE mtgMeetingMinutes (
    mtgMeetingId                int IDENTITY(1,1) NOT NULL CONSTRAINT PK_mtgMeetingMinutes PRIMARY KEY,
    mtgMeetingSequenceId        int           NULL,   -- !null-unsafe
    mtgMeetingCode              varchar(20)   NULL,
    mtgMeetingMinutesCreatedBy  int           NULL,
    mtgMeetingActualVenue       varchar(100)  NULL,
    mtgMeetingNotes             text          NULL,   -- memo (UI 2000 / unlimited)
    mtgMeetingDate              datetime      NULL,   -- compared with 'yyyy/MM/dd' literals
    mtgMeetingExpectedStart     datetime      NULL,
    mtgMeetingExpectedEnd       datetime      NULL,
    mtgMeetingActualStart       datetime      NULL,
    mtgMeetingActualEnd         datetime      NULL,
    mtgMeetingModifiedDate      datetime      NULL,
    mtgMeetingModifiedBy        int           NULL
);

-- ---------------------------------------------------------------------
-- mtgMeetingAttendee  -- updated AND deleted through SqlCommandBuilder, so it
-- needs a key; no surrogate column is referenced => composite key inferred
-- ---------------------------------------------------------------------
CREATE TABLE mtgMeetingAttendee (
    mtgMeetingId                int       NOT NULL,   -- mtgMeetingMinutes.mtgMeetingId
    mtgAttendeeId               int       NOT NULL,   -- mntPersonnel.mntPersonId
    mtgAttendeeAttended         int       NULL CONSTRAINT DF_mtgMeetingAttendee_Attended DEFAULT (0),
    mtgAttendeeApologyReceived  int       NULL CONSTRAINT DF_mtgMeetingAttendee_Apology  DEFAULT (0),
    mtgAttendeeAbsent           int       NULL CONSTRAINT DF_mtgMeetingAttendee_Absent   DEFAULT (0),
    mtgAttendeeCopy             int       NULL CONSTRAINT DF_mtgMeetingAttendee_Copy     DEFAULT (0),
    mtgAttendeeModifiedDate     datetime  NULL,
    mtgAttendeeModifiedBy       int       NULL,
    CONSTRAINT PK_mtgMeetingAttendee PRIMARY KEY (mtgMeetingId, mtgAttendeeId)
);

-- ---------------------------------------------------------------------
-- mtgMeetingAction  -- new rows sent with mtgActionId = 0 => identity
-- ---------------------------------------------------------------------
CREATE TABLE mtgMeetingAction (
    mtgActionId            int IDENTITY(1,1) NOT NULL CONSTRAINT PK_mtgMeetingAction PRIMARY KEY,
    mtgMeetingSequenceId   int           NULL,   -- !null-unsafe
    mtgMeetingId           int           NULL,   -- !null-unsafe
    mtgActionCode          varchar(20)   NULL,   -- ORDER BY mtgActionCode
    mtgActionDetails       text          NULL,   -- memo (UI 2000)
    mtgActionPriority      varchar(10)   NULL,   -- 'H','M','L'
    mtgActionStatus        varchar(10)   NULL,   -- 'O','C','P'
    mtgActionOwner         int           NULL,   -- mntPersonId
    mtgActionDate          datetime      NULL,
    mtgActionTargetDate    datetime      NULL,   -- compared with 'yyyy/MM/dd' literal
    mtgActionActualDate    datetime      NULL,
    mtgActionModifiedDate  datetime      NULL,
    mtgActionModifiedBy    int           NULL
);

-- ---------------------------------------------------------------------
-- mtgMeetingActionUpdate  -- "autoincrement Ids" per code comment; new rows
-- sent with mtgActionUpdateId = 0
-- ---------------------------------------------------------------------
CREATE TABLE mtgMeetingActionUpdate (
    mtgActionUpdateId            int IDENTITY(1,1) NOT NULL CONSTRAINT PK_mtgMeetingActionUpdate PRIMARY KEY,
    mtgActionId                  int       NULL,
    mtgMeetingId                 int       NULL,   -- always written as 0
    mtgMeetingSequenceId         int       NULL,
    mtgActionUpdateDate          datetime  NULL,   -- !null-unsafe (CDate in MelleTo)
    mtgActionUpdateDetails       text      NULL,   -- memo (grid 1000)
    mtgActionUpdateModifiedDate  datetime  NULL,
    mtgActionUpdateModifiedBy    int       NULL
);

-- ---------------------------------------------------------------------
-- mtgMeetingDocument  -- new rows sent with mtgDocumentId = 0 => identity
-- ---------------------------------------------------------------------
CREATE TABLE mtgMeetingDocument (
    mtgDocumentId            int IDENTITY(1,1) NOT NULL CONSTRAINT PK_mtgMeetingDocument PRIMARY KEY,
    mtgMeetingSequenceId     int           NULL,   -- !null-unsafe (CInt)
    mtgMeetingId             int           NULL,
    mtgDocumentName          varchar(400)  NULL,
    mtgDocumentPath          text          NULL,   -- memo on Access (padded); UI 1000
    mtgDocumentDesc          varchar(200)  NULL,
    mtgDocumentAuthor        int           NULL,   -- mntPersonId
    mtgDocumentVersion       varchar(20)   NULL,
    mtgDocumentDateAdded     datetime      NULL,
    mtgDocumentDate          datetime      NULL,
    mtgDocumentModifiedDate  datetime      NULL,
    mtgDocumentModifiedBy    int           NULL
);

-- ---------------------------------------------------------------------
-- tskTaskList  -- action-point tasks (tskAssociatedType 'MTG', tskTaskType 19)
-- ---------------------------------------------------------------------
CREATE TABLE tskTaskList (
    tskTaskId            int IDENTITY(1,1) NOT NULL CONSTRAINT PK_tskTaskList PRIMARY KEY,
    tskPersonId          int           NULL,   -- !null-unsafe (oTasks.RetrieveRelated)
    tskAssociatedType    varchar(10)   NULL,   -- 'MTG'
    tskAssociatedId      int           NULL,   -- mtgMeetingSequenceId
    tskTableType         varchar(10)   NULL,   -- 'A'
    tskTableItemId       int           NULL,   -- mtgMeetingId
    tskChildTableItemId  int           NULL,   -- mtgActionId
    tskAssignedDate      datetime      NULL,
    tskTargetDate        datetime      NULL,
    tskCompletedDate     datetime      NULL,
    tskAssignedBy        int           NULL,
    tskTaskCompleted     int           NULL CONSTRAINT DF_tskTaskList_Completed DEFAULT (0),  -- 0 Open, 1 Closed, 2 Pending closure
    tskTaskPriority      varchar(10)   NULL,   -- first letter: 'H','M','L'
    tskTaskDetails       text          NULL,   -- memo
    tskTaskType          int           NULL,
    tskTaskModifiedDate  datetime      NULL,
    tskTaskModifiedBy    int           NULL
);

-- =====================================================================
-- Rows a first start needs
-- =====================================================================

-- mntConfiguration: read as Rows(0) by the main program and user maintenance.
-- 'NONE' = the code's own "no licence entered" sentinel (the main program
-- then asks for a licence key).  mntDatabaseVersion = the programs'
-- AssemblyVersion Major.Minor (1.0.0.0 -> '1.0').
INSERT INTO mntConfiguration (mntLicenceKey, mntLicenceCompany, mntDatabaseVersion, mntSubProgProjects)
VALUES ('NONE', NULL, '1.0', 1);

-- Person 1 (fresh identity => id 1) for the administrator user 1.
INSERT INTO mntPersonnel (mntPersonSurname, mntPersonForenames, mntPersonReportInitials,
                          mntPersonExternal, mntPersonManagement, mntPersonRetired, mntPersonInternalRate,
                          mntPersonModifiedDate, mntPersonModifiedBy)
VALUES ('Administrator', 'System', 'ADMIN', 0, 0, 0, 0, GETDATE(), 1);

-- User 1 = the built-in administrator (access 0, unrestricted, enabled).
-- Initial password 'changeme' (plain text, as the code stores and compares
-- it); named in the README, change it after the first login.
INSERT INTO mntUser (mntUserId, mntUserName, mntUserDisplayName, mntUserPassword,
                     mntUserAccess, mntUserLevel, mntUserDisabled, mntUserModifiedDate, mntUserModifiedBy)
VALUES (1, 'admin', 'System Administrator', 'changeme', 0, 0, 0, GETDATE(), 1);

-- Root organisation (fresh identity => id 1, parent 0): the tree needs one root (OR1).
INSERT INTO orgOrganisation (orgOrganisationName, orgOrganisationCode,
                             orgParentOrgID, orgDisabled, orgModifiedDate, orgModifiedBy)
VALUES ('Organisation', 'ORG', 0, 0, GETDATE(), 1);
