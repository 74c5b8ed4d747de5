-- External Definitions tables. ImportExternalDefinitions only UPDATEs the texts of
-- ED_ImprovementMeasures by RecNumber, so one row per improvement number (1 to 64) exists beforehand;
-- it truncates and refills ED_Addenda, ED_RPD and ED_MeanSAPRatings. ED_DatabaseVersion holds one row.

CREATE TABLE [991 RdSAP2009-ED_ImprovementMeasures] (
    [RecNumber] int NOT NULL DEFAULT 0,
    [RecAction] nvarchar(max) NOT NULL DEFAULT '',
    [RecTitle] nvarchar(max) NOT NULL DEFAULT '',
    [RecText] nvarchar(max) NOT NULL DEFAULT '',
    [RecAction_Welsh] nvarchar(max) NOT NULL DEFAULT '',
    [RecTitle_Welsh] nvarchar(max) NOT NULL DEFAULT '',
    [RecText_Welsh] nvarchar(max) NOT NULL DEFAULT '',
    [RecAction_Scotland] nvarchar(max) NOT NULL DEFAULT '',
    [RecTitle_Scotland] nvarchar(max) NOT NULL DEFAULT '',
    [RecText_Scotland] nvarchar(max) NOT NULL DEFAULT '',
    [RecAction_NI] nvarchar(max) NOT NULL DEFAULT '',
    [RecTitle_NI] nvarchar(max) NOT NULL DEFAULT '',
    [RecText_NI] nvarchar(max) NOT NULL DEFAULT ''
);
GO

CREATE TABLE [991 RdSAP2009-ED_Addenda] (
    [Code] int NOT NULL DEFAULT 0,
    [Circumstance] nvarchar(max) NOT NULL DEFAULT '',
    [EnglishText] nvarchar(max) NOT NULL DEFAULT '',
    [WelshText] nvarchar(max) NOT NULL DEFAULT ''
);
GO

CREATE TABLE [991 RdSAP2009-ED_RPD] (
    [Code] int NOT NULL DEFAULT 0,
    [EnglishText] nvarchar(max) NOT NULL DEFAULT '',
    [WelshText] nvarchar(max) NOT NULL DEFAULT ''
);
GO

CREATE TABLE [ED_MeanSAPRatings] (
    [Country] nvarchar(255) NOT NULL DEFAULT '',
    [MeanSAPRating] int NOT NULL DEFAULT 0
);
GO

CREATE TABLE [ED_DatabaseVersion] (
    [EDVersion] nvarchar(255) NOT NULL DEFAULT '',
    [EDDate] datetime NULL
);
GO

INSERT INTO [ED_DatabaseVersion] (EDVersion, EDDate) VALUES ('', NULL);
GO

INSERT INTO [991 RdSAP2009-ED_ImprovementMeasures] (RecNumber) VALUES (1);

INSERT INTO [991 RdSAP2009-ED_ImprovementMeasures] (RecNumber) VALUES (2);

INSERT INTO [991 RdSAP2009-ED_ImprovementMeasures] (RecNumber) VALUES (3);

INSERT INTO [991 RdSAP2009-ED_ImprovementMeasures] (RecNumber) VALUES (4);

INSERT INTO [991 RdSAP2009-ED_ImprovementMeasures] (RecNumber) VALUES (5);

INSERT INTO [991 RdSAP2009-ED_ImprovementMeasures] (RecNumber) VALUES (6);

INSERT INTO [991 RdSAP2009-ED_ImprovementMeasures] (RecNumber) VALUES (7);

INSERT INTO [991 RdSAP2009-ED_ImprovementMeasures] (RecNumber) VALUES (8);

INSERT INTO [991 RdSAP2009-ED_ImprovementMeasures] (RecNumber) VALUES (9);

INSERT INTO [991 RdSAP2009-ED_ImprovementMeasures] (RecNumber) VALUES (10);

INSERT INTO [991 RdSAP2009-ED_ImprovementMeasures] (RecNumber) VALUES (11);

INSERT INTO [991 RdSAP2009-ED_ImprovementMeasures] (RecNumber) VALUES (12);

INSERT INTO [991 RdSAP2009-ED_ImprovementMeasures] (RecNumber) VALUES (13);

INSERT INTO [991 RdSAP2009-ED_ImprovementMeasures] (RecNumber) VALUES (14);

INSERT INTO [991 RdSAP2009-ED_ImprovementMeasures] (RecNumber) VALUES (15);

INSERT INTO [991 RdSAP2009-ED_ImprovementMeasures] (RecNumber) VALUES (16);

INSERT INTO [991 RdSAP2009-ED_ImprovementMeasures] (RecNumber) VALUES (17);

INSERT INTO [991 RdSAP2009-ED_ImprovementMeasures] (RecNumber) VALUES (18);

INSERT INTO [991 RdSAP2009-ED_ImprovementMeasures] (RecNumber) VALUES (19);

INSERT INTO [991 RdSAP2009-ED_ImprovementMeasures] (RecNumber) VALUES (20);

INSERT INTO [991 RdSAP2009-ED_ImprovementMeasures] (RecNumber) VALUES (21);

INSERT INTO [991 RdSAP2009-ED_ImprovementMeasures] (RecNumber) VALUES (22);

INSERT INTO [991 RdSAP2009-ED_ImprovementMeasures] (RecNumber) VALUES (23);

INSERT INTO [991 RdSAP2009-ED_ImprovementMeasures] (RecNumber) VALUES (24);

INSERT INTO [991 RdSAP2009-ED_ImprovementMeasures] (RecNumber) VALUES (25);

INSERT INTO [991 RdSAP2009-ED_ImprovementMeasures] (RecNumber) VALUES (26);

INSERT INTO [991 RdSAP2009-ED_ImprovementMeasures] (RecNumber) VALUES (27);

INSERT INTO [991 RdSAP2009-ED_ImprovementMeasures] (RecNumber) VALUES (28);

INSERT INTO [991 RdSAP2009-ED_ImprovementMeasures] (RecNumber) VALUES (29);

INSERT INTO [991 RdSAP2009-ED_ImprovementMeasures] (RecNumber) VALUES (30);

INSERT INTO [991 RdSAP2009-ED_ImprovementMeasures] (RecNumber) VALUES (31);

INSERT INTO [991 RdSAP2009-ED_ImprovementMeasures] (RecNumber) VALUES (32);

INSERT INTO [991 RdSAP2009-ED_ImprovementMeasures] (RecNumber) VALUES (33);

INSERT INTO [991 RdSAP2009-ED_ImprovementMeasures] (RecNumber) VALUES (34);

INSERT INTO [991 RdSAP2009-ED_ImprovementMeasures] (RecNumber) VALUES (35);

INSERT INTO [991 RdSAP2009-ED_ImprovementMeasures] (RecNumber) VALUES (36);

INSERT INTO [991 RdSAP2009-ED_ImprovementMeasures] (RecNumber) VALUES (37);

INSERT INTO [991 RdSAP2009-ED_ImprovementMeasures] (RecNumber) VALUES (38);

INSERT INTO [991 RdSAP2009-ED_ImprovementMeasures] (RecNumber) VALUES (39);

INSERT INTO [991 RdSAP2009-ED_ImprovementMeasures] (RecNumber) VALUES (40);

INSERT INTO [991 RdSAP2009-ED_ImprovementMeasures] (RecNumber) VALUES (41);

INSERT INTO [991 RdSAP2009-ED_ImprovementMeasures] (RecNumber) VALUES (42);

INSERT INTO [991 RdSAP2009-ED_ImprovementMeasures] (RecNumber) VALUES (43);

INSERT INTO [991 RdSAP2009-ED_ImprovementMeasures] (RecNumber) VALUES (44);

INSERT INTO [991 RdSAP2009-ED_ImprovementMeasures] (RecNumber) VALUES (45);

INSERT INTO [991 RdSAP2009-ED_ImprovementMeasures] (RecNumber) VALUES (46);

INSERT INTO [991 RdSAP2009-ED_ImprovementMeasures] (RecNumber) VALUES (47);

INSERT INTO [991 RdSAP2009-ED_ImprovementMeasures] (RecNumber) VALUES (48);

INSERT INTO [991 RdSAP2009-ED_ImprovementMeasures] (RecNumber) VALUES (49);

INSERT INTO [991 RdSAP2009-ED_ImprovementMeasures] (RecNumber) VALUES (50);

INSERT INTO [991 RdSAP2009-ED_ImprovementMeasures] (RecNumber) VALUES (51);

INSERT INTO [991 RdSAP2009-ED_ImprovementMeasures] (RecNumber) VALUES (52);

INSERT INTO [991 RdSAP2009-ED_ImprovementMeasures] (RecNumber) VALUES (53);

INSERT INTO [991 RdSAP2009-ED_ImprovementMeasures] (RecNumber) VALUES (54);

INSERT INTO [991 RdSAP2009-ED_ImprovementMeasures] (RecNumber) VALUES (55);

INSERT INTO [991 RdSAP2009-ED_ImprovementMeasures] (RecNumber) VALUES (56);

INSERT INTO [991 RdSAP2009-ED_ImprovementMeasures] (RecNumber) VALUES (57);

INSERT INTO [991 RdSAP2009-ED_ImprovementMeasures] (RecNumber) VALUES (58);

INSERT INTO [991 RdSAP2009-ED_ImprovementMeasures] (RecNumber) VALUES (59);

INSERT INTO [991 RdSAP2009-ED_ImprovementMeasures] (RecNumber) VALUES (60);

INSERT INTO [991 RdSAP2009-ED_ImprovementMeasures] (RecNumber) VALUES (61);

INSERT INTO [991 RdSAP2009-ED_ImprovementMeasures] (RecNumber) VALUES (62);

INSERT INTO [991 RdSAP2009-ED_ImprovementMeasures] (RecNumber) VALUES (63);

INSERT INTO [991 RdSAP2009-ED_ImprovementMeasures] (RecNumber) VALUES (64);

GO
