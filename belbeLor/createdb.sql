-- Component library: the tables the program reads and writes (SQLite).
-- Components is the desktop library; '3DXCOMPONENTS' is the same library in platform mode, where each row also
-- keeps the platform id (PLMID) of its part or board file. Height is in metres, offsets and rotation as in the
-- board model.
CREATE TABLE IF NOT EXISTS Components (
    [ID] INTEGER PRIMARY KEY AUTOINCREMENT NOT NULL,
    [Name] TEXT,
    [PartNumber] TEXT,
    [Location] TEXT,
    [Part] TEXT,
    [Configuration] TEXT,
    [Height] REAL,
    [Orientation] TEXT,
    [RefDesSeed] TEXT,
    [ComponentType] INTEGER,
    [CadSystem] INTEGER,
    [XOffset] REAL,
    [YOffset] REAL,
    [Rotation] REAL,
    [ZOffset] REAL,
    [DeviceClass] TEXT
);

CREATE TABLE IF NOT EXISTS '3DXCOMPONENTS' (
    [ID] INTEGER PRIMARY KEY AUTOINCREMENT NOT NULL,
    [Name] TEXT,
    [PartNumber] TEXT,
    [Location] TEXT,
    [Part] TEXT,
    [Configuration] TEXT,
    [Height] REAL,
    [Orientation] TEXT,
    [RefDesSeed] TEXT,
    [ComponentType] INTEGER,
    [CadSystem] INTEGER,
    [XOffset] REAL,
    [YOffset] REAL,
    [Rotation] REAL,
    [ZOffset] REAL,
    [DeviceClass] TEXT,
    [PLMID] TEXT
);

-- Predefined component properties (names) and their values per component.
CREATE TABLE IF NOT EXISTS Properties (
    [ID] INTEGER PRIMARY KEY AUTOINCREMENT NOT NULL,
    [Name] TEXT NOT NULL
);

CREATE TABLE IF NOT EXISTS ComponentProperties (
    [ComponentID] INTEGER NOT NULL,
    [PropertyID] INTEGER NOT NULL,
    [Value] TEXT,
    PRIMARY KEY ([ComponentID], [PropertyID])
);

-- Properties the user adds in the library window, and their values per component.
CREATE TABLE IF NOT EXISTS CustomProperties (
    [ID] INTEGER PRIMARY KEY AUTOINCREMENT NOT NULL,
    [Name] TEXT NOT NULL
);

CREATE TABLE IF NOT EXISTS CustomComponentProperties (
    [ComponentID] INTEGER NOT NULL,
    [PropertyID] INTEGER NOT NULL,
    [Value] TEXT,
    PRIMARY KEY ([ComponentID], [PropertyID])
);

-- Collaboration messages (inbox and sent items) and the times of synchronisation.
CREATE TABLE IF NOT EXISTS Messages (
    [ID] INTEGER PRIMARY KEY AUTOINCREMENT NOT NULL,
    [MessageType] TEXT,
    [Filename] TEXT,
    [Description] TEXT,
    [Timestamp] TEXT,
    [User] TEXT,
    [IsRead] INTEGER NOT NULL DEFAULT 0,
    [Owner] TEXT,
    [IsSynchronised] INTEGER NOT NULL DEFAULT 0,
    [ResponseFile] TEXT,
    [MailBox] INTEGER NOT NULL DEFAULT 0,
    [IsDeleted] INTEGER NOT NULL DEFAULT 0,
    [Contents] TEXT
);

CREATE TABLE IF NOT EXISTS Sync (
    [ID] INTEGER PRIMARY KEY AUTOINCREMENT NOT NULL,
    [SyncTime] DATETIME NOT NULL DEFAULT CURRENT_TIMESTAMP,
    [NoFiles] INTEGER
);
