-- Eurocode 3 design tables of the joint design modules (eDSN.eDSN_SteelUnits). Strengths in N/mm2,
-- areas in mm2, diameters in mm (EN 1993-1-8 Tables 2.1, 3.1, 3.4, 4.1; EN 1993-1-1 Table 6.1; EN 1090-2).
CREATE TABLE IF NOT EXISTS EC3_PartialSafetyFactors (SafteyFactor TEXT PRIMARY KEY, Value REAL);
INSERT INTO EC3_PartialSafetyFactors VALUES
    ('gammaM0', 1.0),
    ('gammaM1', 1.0),
    ('gammaM2', 1.25),
    ('gammaMb', 1.25),
    ('gammaMw', 1.25);

-- Nominal ultimate tensile strength fub of the bolt classes.
CREATE TABLE IF NOT EXISTS EC3_BoltsUltimateStrength (Standard TEXT, BoltClassStrength TEXT, NominalUltimateTensileStrength REAL);
INSERT INTO EC3_BoltsUltimateStrength VALUES
    ('ISO 4014', '4.6', 400),
    ('ISO 4014', '5.6', 500),
    ('ISO 4014', '8.8', 800),
    ('ISO 4014', '10.9', 1000);

-- Tensile stress area As of the bolt diameters.
CREATE TABLE IF NOT EXISTS EC3_BoltsTensileStressArea (Standard TEXT, BoltDiameter REAL, BoltTensileStressArea REAL);
INSERT INTO EC3_BoltsTensileStressArea VALUES
    ('ISO 4014', 12, 84.3),
    ('ISO 4014', 16, 157),
    ('ISO 4014', 20, 245),
    ('ISO 4014', 22, 303),
    ('ISO 4014', 24, 353),
    ('ISO 4014', 27, 459),
    ('ISO 4014', 30, 561);

-- Imperfection factors of the buckling curves.
CREATE TABLE IF NOT EXISTS EC3_ImperfectionFactorsBucklingCurves (BucklingCurve TEXT PRIMARY KEY, ImperfectionFactorAlpha REAL);
INSERT INTO EC3_ImperfectionFactorsBucklingCurves VALUES
    ('a0', 0.13), ('a', 0.21), ('b', 0.34), ('c', 0.49), ('d', 0.76);

-- Oversized round holes (EN 1090-2 Table 11): the hole diameter by bolt diameter (clearance 3 for M12-M14,
-- 4 for M16-M22, 6 for M24, 8 from M27).
CREATE TABLE IF NOT EXISTS EC3_OversizedHoles (BoltDiameter REAL PRIMARY KEY, OversizedHoleDiameter REAL);
INSERT INTO EC3_OversizedHoles VALUES
    (12, 15), (14, 17), (16, 20), (20, 24), (22, 26), (24, 30), (27, 35), (30, 38);

-- Correlation factor beta_w of fillet welds by steel grade.
CREATE TABLE IF NOT EXISTS EC3_FilletWeldCorrelationFactorBeta (Material TEXT PRIMARY KEY, Beta REAL);
INSERT INTO EC3_FilletWeldCorrelationFactorBeta VALUES
    ('S235', 0.8), ('S275', 0.85), ('S355', 0.9), ('S420', 1.0), ('S450', 1.0), ('S460', 1.0);

-- The alpha curves for the effective length of a bolt row next to a stiffener (Figure 6.11), each as
-- lambda1 = C + A lambda2 / (1 + (B lambda2)^K)^(1/K): lambda1 is C at lambda2 = 0 (1.25 / (alpha - 2.75))
-- and falls towards 0 near lambda2 = alpha lambda1 / 2.
CREATE TABLE IF NOT EXISTS EC3_AlphaCoeffParamForEffLength (Alpha REAL PRIMARY KEY, K REAL, A REAL, B REAL, C REAL);
INSERT INTO EC3_AlphaCoeffParamForEffLength VALUES
    (8.000, 2, -0.2500, 1.0500, 0.2381),
    (6.283, 2, -0.3183, 0.8997, 0.3538),
    (5.500, 2, -0.3636, 0.8000, 0.4545),
    (5.000, 2, -0.4000, 0.7200, 0.5556),
    (4.750, 2, -0.4211, 0.6737, 0.6250),
    (4.500, 2, -0.4444, 0.6222, 0.7143),
    (4.450, 2, -0.4494, 0.6112, 0.7353);

-- Report texts of the joint design modules by key, ahead of the modules' own resources (which hold them all).
CREATE TABLE IF NOT EXISTS JointDesignResources (ResourceKey TEXT PRIMARY KEY, ResourceValue TEXT);
