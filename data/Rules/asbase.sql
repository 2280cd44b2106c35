-- Defaults (UK2_DFT_*) and template (UK2_TPT_*) tables that the rule base ASRuleBase reads.
-- Column names are the names of the rules' joint properties. A defaults table has one row
-- "Default" (first column) whose values fill the rule's not-saved properties on every build; a
-- template table has one row per combination of its matching columns (the selected profiles)
-- whose other columns fill the rule's input properties once the members are selected.

CREATE TABLE UK2_DFT_MezzanineFloor (
    Name         TEXT NOT NULL,
    BeamMaterial TEXT,
    BeamCoating  TEXT,
    TieMaterial  TEXT,
    TieCoating   TEXT
);
INSERT INTO UK2_DFT_MezzanineFloor VALUES ('Default', 'S390GD', 'Galvanised', 'S275', 'Galvanised');

CREATE TABLE UK2_DFT_TrimmerConnection (
    Name TEXT NOT NULL,
    CleatPrefix TEXT, PackPlatePrefix TEXT, Lot_Phase TEXT,
    CleatMaterial TEXT, CleatCoating TEXT, CleatName TEXT, CleatCommodity TEXT, CleatModelRole TEXT, CleatOthers TEXT,
    CleatAltMaterial TEXT, CleatAltCoating TEXT, CleatAltName TEXT, CleatAltCommodity TEXT, CleatAltModelRole TEXT, CleatAltOthers TEXT,
    SpecialPartMaterial TEXT, SpecialPartCoating TEXT, SpecialPartName TEXT, SpecialPartCommodity TEXT, SpecialPartModelRole TEXT, SpecialPartOthers TEXT,
    FormedEndMaterial TEXT, FormedEndCoating TEXT, FormedEndName TEXT, FormedEndCommodity TEXT, FormedEndModelRole TEXT, FormedEndOthers TEXT,
    PackPlateMaterial TEXT, PackPlateCoating TEXT, PackPlateName TEXT, PackPlateCommodity TEXT, PackPlateModelRole TEXT, PackPlateOthers TEXT,
    NSPackPlateMaterial TEXT, NSPackPlateCoating TEXT, NSPackPlateName TEXT, NSPackPlateCommodity TEXT, NSPackPlateModelRole TEXT, NSPackPlateOthers TEXT,
    BoltType TEXT, BoltGrade TEXT, BoltAssembly TEXT, BoltCoating TEXT, BoltModelRole TEXT,
    BoltFixingCoating TEXT, BoltFixingModelRole TEXT,
    UW_WeldType TEXT, UW_SurfaceShape TEXT, UW_WeldPreparation TEXT, UW_Thickness REAL,
    LW_WeldType TEXT, LW_SurfaceShape TEXT, LW_WeldPreparation TEXT, LW_Thickness REAL, LW_DistFromUpper REAL,
    WeldLocation TEXT, WeldSingleLength REAL, WeldContinuous INTEGER, WeldText TEXT
);
INSERT INTO UK2_DFT_TrimmerConnection VALUES ('Default',
    'TC', 'PP', '',
    'S390GD', 'Galvanised', 'Trimmer cleat', '', 'Cold_Rolled_Acc', '',
    'S275', 'Galvanised', 'Trimmer cleat', '', 'Cold_Rolled_Acc', '',
    'S390GD', 'Galvanised', 'Formed end', '', 'Cold_Rolled_Acc', '',
    'S390GD', 'Galvanised', 'Formed end', '', 'Cold_Rolled_Acc', '',
    'S275', 'Galvanised', 'Packing plate', '', 'Cold_Rolled_Acc', '',
    'S275', 'Galvanised', 'Packing plate', '', 'Cold_Rolled_Acc', '',
    'SET', '8.8', 'Standard', 'BZP', 'Bolt',
    'BZP', 'Bolt',
    '9', '0', '0', 3.0,
    '9', '0', '0', 3.0, 0.0,
    'Shop', 0.0, 1, '');

-- Templates of the trimmer connections: MainMember / SecondaryMember... hold profile keys
-- (section class # section name) and select the row; the other columns are the inputs it gives.
CREATE TABLE UK2_TPT_TrimmerConnection_Single (
    Name TEXT NOT NULL, MainMember TEXT, SecondaryMember TEXT,
    SecEndSetout TEXT, Clearance INTEGER, EndDist INTEGER, UseCSKBoltMain INTEGER, UseCSKBoltSec INTEGER, UseRCR INTEGER,
    HPlateThickness REAL, HPlateWidth REAL, HPlateEndDistance REAL, HPlateHoleDia REAL,
    AutoFormDirection TEXT, BoltArrangement TEXT, TypePBoltDiameter TEXT, TypePBoltCentres TEXT, TypeWNumberOfBolts TEXT,
    StandardCleat INTEGER, TrimmerCleatClass TEXT, TrimmerCleatSize TEXT, SwapCleatSide INTEGER, SwapCleatOrient INTEGER,
    FixingBoltCentres REAL, BackMarkMain REAL, BackMarkSecondary REAL, EdgeDistanceTop REAL, EdgeDistanceBottom REAL, OffsetCleat REAL
);
INSERT INTO UK2_TPT_TrimmerConnection_Single VALUES ('IPE300_C20216', 'IPE#IPE300', 'CR_C#C20216',
    'Enddiststd', 10, 30, 0, 0, 0,
    0.0, 0.0, 0.0, 0.0,
    'AutoformOut', 'TypeP', '12', '50', '2',
    1, 'L', 'L80x80x8', 0, 0,
    50.0, 40.0, 40.0, 35.0, 35.0, 0.0);

CREATE TABLE UK2_TPT_TrimmerConnection_BaseCleat (
    Name TEXT NOT NULL, MainMember TEXT,
    SecEndSetout TEXT, Clearance INTEGER, EndDist_Base INTEGER, UseCSKBoltSec INTEGER, UseRCR INTEGER, VerticalBackMark REAL,
    AutoFormDirection TEXT, BoltArrangement TEXT, TypePBoltDiameter TEXT, TypePBoltCentres TEXT, TypeWNumberOfBolts TEXT,
    FixingBoltType TEXT, FixingBoltGrade TEXT, FixingBoltLength INTEGER, FixingBoltDiameter REAL, BoltFixingAssembly TEXT,
    FixingBoltCentres REAL, EdgeDistance REAL, BackMark REAL,
    StandardCleat INTEGER, TrimmerBaseCleatClass TEXT, TrimmerBaseCleatSize TEXT, SwapCleatSide INTEGER, SwapCleatOrient INTEGER,
    HPlateThickness REAL, HPlateWidth REAL, HPlateEndDistance REAL, HPlateHoleDia REAL
);

CREATE TABLE UK2_TPT_TrimmerConnection_Double (
    Name TEXT NOT NULL, MainMember TEXT, SecondaryMember1 TEXT, SecondaryMember2 TEXT,
    SecEndSetout TEXT, Clearance INTEGER, EndDist INTEGER, UseCSKBoltSec INTEGER, UseRCR INTEGER, BoltInvertMain1 INTEGER, BoltInvertSec1 INTEGER,
    SecEndSetout2 TEXT, Clearance2 INTEGER, EndDist2 INTEGER, UseCSKBoltSec2 INTEGER, BoltInvertMain2 INTEGER, BoltInvertSec2 INTEGER,
    HPlateThickness REAL, HPlateWidth REAL, HPlateEndDistance REAL, HPlateHoleDia REAL,
    AutoFormDirection TEXT, BoltArrangement TEXT, TypePBoltDiameter TEXT, TypePBoltCentres TEXT, TypeWNumberOfBolts TEXT,
    StandardCleat INTEGER, TrimmerCleatClass TEXT, TrimmerCleatSize TEXT, SwapCleatSide INTEGER, SwapCleatOrient INTEGER,
    FixingBoltCentres REAL, BackMarkMain REAL, BackMarkSecondary REAL, EdgeDistanceTop REAL, EdgeDistanceBottom REAL, OffsetCleat REAL
);
