-- Sample input for the example host: one SAP dwelling (property 1, with its envelopes and
-- openings) and two RdSAP surveys (properties 2 and 3), as rows of the host tables of
-- src/Database/01-host.sql. Columns not named keep their defaults.

INSERT INTO [Project] (PropertyCode, UPRN, Address1, Address2, Town, County, PostCode, SurveyDate, Comments)
VALUES (1, '000000000001', '12 Mill Lane', '', 'Leeds', 'West Yorkshire', 'LS6 2AB', CONVERT(DATETIME, '14/03/2011', 103), 'New-build semi, design stage');
INSERT INTO [Project] (PropertyCode, UPRN, Address1, Address2, Town, County, PostCode, SurveyDate, Comments)
VALUES (2, '000000000002', '7 Station Road', '', 'Bristol', '', 'BS5 6JT', CONVERT(DATETIME, '02/05/2011', 103), '');
INSERT INTO [Project] (PropertyCode, UPRN, Address1, Address2, Town, County, PostCode, SurveyDate, Comments)
VALUES (3, '000000000003', 'Flat 4', '21 Queen Street', 'Edinburgh', '', 'EH2 1JX', CONVERT(DATETIME, '09/06/2011', 103), '');
GO

INSERT INTO [Energy] (PropertyCode, SAPversion, SAPSystem, Region, TransactionType, RPD, SurveyDate,
    DwellingType1, DwellingType2, YearOfConstruction, ElectricityTariff, NoOfLights, NoOfLowEnergyLights,
    PercentLowEnergyLights, MWT_TerrainType, NoOfHabitableRooms, NoOfHeatedHabitableRooms, ThermalMass,
    LivingRoomArea, Shading, PressureTestType, PressureTestValue, NoOfStoreys, NoOfFans, NoOfShelteredSides,
    VentilationType, PrimaryHeatingType, NoOfHeatingSystems, PrimaryHeatingFuel, BoilerSelect, BoilerType,
    BoilerOptions, BoilerDescription, BoilerEfficiency, HeatingSystemControlType, PumpType, FlueType,
    FanAssistedPresent, EmitterType, SecondaryHeatingType, HotWaterHeatingType, HotWaterStoragePresent,
    WaterHeatingFuel, CylinderPresent, CylinderStatPresent, TimerPresent, HotWaterVolume,
    HotWaterInsulationType, HotWaterInsulationThickness, PipeInsulationPresent, ITRegion, HeatingCodePrimary,
    PrimaryHeatingGroup, BoilerInterlock, TMPKnown, TBYValue)
VALUES (1, '9.90', 'SAP', 'England and Wales', 'New Dwelling', '1', CONVERT(DATETIME, '14/03/2011', 103),
    'House', 'Semi-Detached', '2011', 'Standard', 10, 10,
    100, 'Suburban', 5, 5, 'Medium',
    18.2, 'Average/unknown', 'Design stage - predicted', 5.0, 2, 3, 1,
    'Natural', 'Individual heating system', 'One heating system', 'Gas', 'Manufacturers Data - SEDBUK 2009', 'Gas boilers 1998 or later',
    'Condensing combi with automatic ignition', 'Condensing combi boiler', 88.0, 'Programmer, room thermostat and TRVs', 'Heated Space', 'Room Sealed',
    1, 'Radiators', 'None', 'From combi boiler', 0,
    'Gas', 0, 0, 0, '',
    '', '', 1, 'East Pennines', 104,
    1, 1, 'SAP Calculated Value', 0.08);
GO

INSERT INTO [991 RdSAP2009-P_Data-Envelopes] (EnvelopeCode, PropertyCode, EnvelopeTypeCode, Name, Storey, UValue, KValue, Perimeter, Area, Height)
VALUES (101, 1, 4, 'Ground floor', 0, 0.18, 110, 19.2, 42.0, 2.4);
INSERT INTO [991 RdSAP2009-P_Data-Envelopes] (EnvelopeCode, PropertyCode, EnvelopeTypeCode, Name, Storey, UValue, KValue, Perimeter, Area, Height)
VALUES (102, 1, 1, 'External walls', 0, 0.28, 60, 0, 75.5, 0);
INSERT INTO [991 RdSAP2009-P_Data-Envelopes] (EnvelopeCode, PropertyCode, EnvelopeTypeCode, Name, Storey, UValue, KValue, Perimeter, Area, Height)
VALUES (103, 1, 9, 'Party wall', 0, 0, 70, 0, 38.4, 0);
INSERT INTO [991 RdSAP2009-P_Data-Envelopes] (EnvelopeCode, PropertyCode, EnvelopeTypeCode, Name, Storey, UValue, KValue, Perimeter, Area, Height)
VALUES (104, 1, 2, 'Pitched roof, insulated at ceiling', 1, 0.13, 9, 0, 42.0, 0);
INSERT INTO [991 RdSAP2009-P_Data-Envelopes] (EnvelopeCode, PropertyCode, EnvelopeTypeCode, Name, Storey, UValue, KValue, Perimeter, Area, Height)
VALUES (105, 1, 7, 'First floor', 1, 0, 18, 0, 42.0, 2.5);
GO

INSERT INTO [991 RdSAP2009-P_Data-Openings] (OpeningCode, EnvelopeCode, OpeningTypeCode, Name, OrientationCode, ConstructionCode, SourceCode, UValue, GValue, FrameFactorKnown, FrameFactor, Width, Height, Area, Description, OverhangWidthCode, OverhangRatio)
VALUES (201, 102, 4, 'Front windows', 1, 0, 3, 1.6, 0.63, 1, 0.7, 2.4, 1.2, 5.76, 'Double glazed, PVC-U, low-E', 0, '0');
INSERT INTO [991 RdSAP2009-P_Data-Openings] (OpeningCode, EnvelopeCode, OpeningTypeCode, Name, OrientationCode, ConstructionCode, SourceCode, UValue, GValue, FrameFactorKnown, FrameFactor, Width, Height, Area, Description, OverhangWidthCode, OverhangRatio)
VALUES (202, 102, 4, 'Rear windows', 5, 0, 3, 1.6, 0.63, 1, 0.7, 3.0, 1.2, 7.2, 'Double glazed, PVC-U, low-E', 0, '0');
INSERT INTO [991 RdSAP2009-P_Data-Openings] (OpeningCode, EnvelopeCode, OpeningTypeCode, Name, OrientationCode, ConstructionCode, SourceCode, UValue, GValue, FrameFactorKnown, FrameFactor, Width, Height, Area, Description, OverhangWidthCode, OverhangRatio)
VALUES (203, 102, 1, 'Front door', 1, 0, 3, 2.0, 0, 0, 0, 0.9, 2.1, 1.89, 'Solid wooden door', 0, '0');
GO

INSERT INTO [RdSAP1] (PropertyCode, SAPversion, SAPsystem, SurveyDate, Competency, RPD, Region, TransactionType,
    DwellingType1, DwellingType2, AgeBandMain, AgeBandRoof, NoOfOpenChimneys, NoOfRooms, NoOfHeatedRooms,
    NoOfStoreys, NoOfLights, NoOfLEL, LELPercentage, WallConstructionMain, WallInsulationMain)
VALUES (2, '9.91', 'RdSAP', CONVERT(DATETIME, '02/05/2011', 103), 'Qualified DEA', 1, 'England and Wales', 'Marketed sale',
    'House', 'Mid-Terrace', 'B', 'B', 1, 5, 5,
    2, 8, 2, 25, 'Solid Brick', 'As Built');
INSERT INTO [RdSAP2] (PropertyCode, WindowAreaMain, DoubleGlazingPercentageMain, DoubleGlazingTypeMain, PercentDraughtStripped,
    NoOfDoors, GroundFloorType, GroundFloorConstruction, GroundFloorInsulation, RoofConstructionMain, RoofAccessMain,
    RoofInsulationTypeMain, RoofInsulationThicknessMain)
VALUES (2, 'Typical', 100, 'Double glazing installed during or after 2002', 80,
    2, 'Ground Floor', 'Suspended Timber', 'As Built', 'Pitched (Slates or Tiles)', 1,
    'Between Joists', '100mm');
INSERT INTO [RdSAP3] (PropertyCode, DimensionType, GroundFloorArea, GroundFloorHeight, GroundFloorPerimeter,
    FirstFloorArea, FirstFloorHeight, FirstFloorPerimeter, PrimaryHeatingType1, PrimaryHeatingType2, BoilerSelect,
    PrimaryHeatingType3, PrimaryHeatingType4, PrimaryHeatingControlType, PrimaryHeatingEmitterType, MeterType,
    MainsGasAvailable, FlueType, SecondaryHeatingType1, WaterHeatingType, CylinderSize, CylinderInsulationType,
    CylinderInsulationThickness, CylinderStatPresent, WaterHeatingFuel)
VALUES (2, 'Internal', 38.5, 2.6, 17.6,
    38.5, 2.5, 17.6, 'Individual heating system', 'Gas', 'SAP Table',
    'Gas boilers (including mains gas and LPG)', 'Regular non-condensing with automatic ignition', 'Programmer, room thermostat and TRVs', 'Radiators', 'Single',
    1, 'Open', 'None', 'From main heating system', 'Normal (90-130 litres)', 'Foam',
    '25mm', 1, 'Gas');
GO

INSERT INTO [RdSAP1] (PropertyCode, SAPversion, SAPsystem, SurveyDate, Competency, RPD, Region, TransactionType,
    DwellingType1, DwellingType2, AgeBandMain, AgeBandRoof, NoOfOpenChimneys, NoOfRooms, NoOfHeatedRooms,
    NoOfStoreys, NoOfLights, NoOfLEL, LELPercentage, WallConstructionMain, WallInsulationMain)
VALUES (3, '9.91', 'RdSAP', CONVERT(DATETIME, '09/06/2011', 103), 'Qualified DEA', 1, 'Scotland', 'Rental (private)',
    'Flat', 'Mid-Terrace', 'F', 'F', 0, 3, 3,
    1, 6, 6, 100, 'Cavity', 'Filled Cavity');
INSERT INTO [RdSAP2] (PropertyCode, WindowAreaMain, DoubleGlazingPercentageMain, DoubleGlazingTypeMain, PercentDraughtStripped,
    NoOfDoors, GroundFloorType, RoofConstructionMain)
VALUES (3, 'Typical', 100, 'Double glazing installed before 2002', 100,
    1, 'Another Dwelling Below', 'Another Dwelling Above');
INSERT INTO [RdSAP3] (PropertyCode, DimensionType, GroundFloorArea, GroundFloorHeight, GroundFloorPerimeter,
    BlockCorridorType, BlockWallLength, BlockFloorLevel, BlockNoOfStoreys, BlockFloorType,
    PrimaryHeatingType1, PrimaryHeatingType2, PrimaryHeatingType3, PrimaryHeatingType4, PrimaryHeatingControlType,
    MeterType, MainsGasAvailable, SecondaryHeatingType1, SecondaryHeatingType2, WaterHeatingType,
    ElectricImmersionOffPeak, CylinderSize, CylinderInsulationType, CylinderInsulationThickness, WaterHeatingFuel)
VALUES (3, 'Internal', 62.0, 2.5, 31.0,
    'Heated corridor', 8.0, 2, 4, 'Mid floor',
    'Individual heating system', 'Electricity', 'Storage rads off peak', 'Modern slimline storage heaters', 'Automatic charge control',
    'Dual', 0, 'Electricity', 'Panel, convector or radiant heaters', 'Electric dual immersion',
    1, 'Normal (90-130 litres)', 'Foam', '50mm', 'Electricity');
GO
