-- The project database's schema (T-SQL). Run once to create a new project database; the program
-- never creates one. Categories (one table each) are added later by the program's schema editor.

-- Category list: rank order (SortOrder) and class version (Version) of each category table.
CREATE TABLE [Categories] (
    [Name] NVARCHAR(64) NOT NULL PRIMARY KEY,
    [SortOrder] INT NOT NULL,
    [Version] INT NOT NULL DEFAULT 0
)
GO
-- The schema: one row per relationship as seen from Category; Reverse names the partner row.
CREATE TABLE [Relationships] (
    [ID] INT IDENTITY(1,1) PRIMARY KEY,
    [Category] NVARCHAR(64) NOT NULL,
    [Relationship] NVARCHAR(64) NOT NULL,
    [Child] NVARCHAR(64) NOT NULL,
    [Reverse] NVARCHAR(64) NOT NULL
)
GO
-- Every link between two items, the hierarchy included (Relationship = 'Comprises').
CREATE TABLE [Links] (
    [ID] INT IDENTITY(1,1) PRIMARY KEY,
    [ParentCategory] NVARCHAR(64) NOT NULL,
    [ParentID] INT NOT NULL,
    [Relationship] NVARCHAR(64) NOT NULL,
    [ChildCategory] NVARCHAR(64) NOT NULL,
    [ChildID] INT NOT NULL,
    [IsTrigger] BIT NOT NULL DEFAULT 0,
    [IsInterface] BIT NOT NULL DEFAULT 0
)
GO
CREATE UNIQUE INDEX [UX_Links] ON [Links] ([ParentCategory], [ParentID], [Relationship], [ChildCategory], [ChildID])
GO
CREATE INDEX [IX_Links_Child] ON [Links] ([ChildCategory], [ChildID])
GO
-- Preferences, a row per user name ('' for an Access project).
CREATE TABLE [Preferences] (
    [UserName] NVARCHAR(128) NOT NULL PRIMARY KEY,
    [DiagramPath] NVARCHAR(255) NOT NULL DEFAULT '',
    [ArchitectureHeading] NVARCHAR(255) NULL,
    [AutoNumber] BIT NOT NULL DEFAULT 0,
    [Polling] BIT NOT NULL DEFAULT 0,
    [PollingInterval] INT NOT NULL DEFAULT 30
)
GO
CREATE TABLE [Logins] (
    [UserName] NVARCHAR(128) NOT NULL PRIMARY KEY,
    [LastLogin] DATETIME NULL
)
GO
-- Diagrams open for editing ('FFBD' / 'Interface').
CREATE TABLE [DiagramLocks] (
    [DiagramType] NVARCHAR(16) NOT NULL,
    [Category] NVARCHAR(64) NOT NULL,
    [EntityID] INT NOT NULL,
    [UserName] NVARCHAR(128) NULL,
    [LockedAt] DATETIME NULL,
    PRIMARY KEY ([DiagramType], [Category], [EntityID])
)
GO
-- Items of the drop-down lists, a list per property key (e.g. cmbOwner).
CREATE TABLE [DropDownItems] (
    [ListName] NVARCHAR(64) NOT NULL,
    [Item] NVARCHAR(255) NOT NULL,
    [SortOrder] INT NOT NULL,
    PRIMARY KEY ([ListName], [Item])
)
GO
