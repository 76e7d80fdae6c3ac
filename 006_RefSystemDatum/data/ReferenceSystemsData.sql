-- ReferenceSystemsData.db3: paesi, meridiani, ellissoidi, proiezioni e sistemi di riferimento
-- letti da RefSysDatumDB e Geodesia. La build lo trasforma nel file .db3 (vedi RefSystemDatum.vbproj).
-- Angoli in gradi decimali; parametri Helmert da WGS 84 al datum locale, convenzione "coordinate frame"
-- (traslazioni in metri, rotazioni in secondi d'arco, scala in ppm), come li applica Geodesia.
-- Cancel: -1 cancellato, 0 normale, 1 inserito dall'utente.

CREATE TABLE Countries ([ID] INTEGER PRIMARY KEY, [NAME] CHAR, [IDNAME] CHAR, [Cancel] INT);
CREATE TABLE Meridians ([ID] INTEGER PRIMARY KEY, [NUMBER] INTEGER, [NAME] CHAR, [Latitude] DOUBLE, [Cancel] INT);
CREATE TABLE Ellipsoides ([ID] INTEGER PRIMARY KEY, [NUMBER] INTEGER, [NAME] CHAR, [AXIS] DOUBLE, [FLAT] DOUBLE, [Cancel] INT);
CREATE TABLE Projections ([ID] INTEGER PRIMARY KEY, [NUMBER] INTEGER, [NAME] CHAR, [Cancel] INT);

INSERT INTO Countries VALUES (1, 'World', 'WORLD', 0), (2, 'Italy', 'ITA', 0), (3, 'Switzerland', 'CHE', 0),
    (4, 'Netherlands', 'NLD', 0), (5, 'United Kingdom', 'GBR', 0), (6, 'France', 'FRA', 0), (7, 'Europe', 'EUR', 0);

-- Latitude contiene la longitudine del meridiano da Greenwich
INSERT INTO Meridians VALUES (1, 8901, 'Greenwich', 0, 0), (2, 8906, 'Rome', 12.4523333333, 0), (3, 8903, 'Paris', 2.33722917, 0),
    (4, 8909, 'Ferro', -17.6666666667, 0), (5, 8907, 'Bern', 7.4395833333, 0), (6, 8902, 'Lisbon', -9.1319061111, 0),
    (7, 8905, 'Madrid', -3.6879388889, 0), (8, 8908, 'Jakarta', 106.8077194444, 0), (9, 8904, 'Bogota', -74.0809166667, 0);

INSERT INTO Ellipsoides VALUES (1, 7030, 'WGS 84', 6378137, 298.257223563, 0), (2, 7019, 'GRS 1980', 6378137, 298.257222101, 0),
    (3, 7022, 'International 1924', 6378388, 297, 0), (4, 7004, 'Bessel 1841', 6377397.155, 299.1528128, 0),
    (5, 7008, 'Clarke 1866', 6378206.4, 294.9786982, 0), (6, 7012, 'Clarke 1880 (RGS)', 6378249.145, 293.465, 0),
    (7, 7001, 'Airy 1830', 6377563.396, 299.3249646, 0), (8, 7024, 'Krassowsky 1940', 6378245, 298.3, 0),
    (9, 7043, 'WGS 72', 6378135, 298.26, 0), (10, 7015, 'Everest 1830 (1937 Adjustment)', 6377276.345, 300.8017, 0),
    (11, 7003, 'Australian National Spheroid', 6378160, 298.25, 0), (12, 7011, 'Clarke 1880 (IGN)', 6378249.2, 293.4660213, 0);

INSERT INTO Projections VALUES (1, 9801, 'Lambert Conic Conformal (1SP)', 0), (2, 9802, 'Lambert Conic Conformal (2SP)', 0),
    (3, 9804, 'Mercator (1SP)', 0), (4, 9805, 'Mercator (2SP)', 0), (5, 9806, 'Cassini-Soldner', 0),
    (6, 9807, 'Transverse Mercator', 0), (7, 9808, 'Transverse Mercator (South Orientated)', 0),
    (8, 9809, 'Oblique Stereographic', 0), (9, 9812, 'Hotine Oblique Mercator (variant A)', 0),
    (10, 9813, 'Laborde Oblique Mercator', 0), (11, 9814, 'Rosenmund Oblique Mercator', 0),
    (12, 9815, 'Hotine Oblique Mercator (variant B)', 0), (13, 9817, 'Lambert Conic Near-Conformal', 0),
    (14, 9818, 'American Polyconic', 0), (15, 9819, 'Krovak', 0), (16, 9820, 'Lambert Azimuthal Equal Area', 0),
    (17, 9822, 'Albers Equal Area', 0), (18, 9826, 'Lambert Conic Conformal (West Orientated)', 0),
    (19, 9828, 'Bonne (South Orientated)', 0), (20, 9829, 'Polar Stereographic (variant B)', 0),
    (21, 9831, 'Guam Projection', 0), (22, 9832, 'Modified Azimuthal Equidistant', 0),
    (23, 9833, 'Hyperbolic Cassini-Soldner', 0), (24, 9834, 'Lambert Cylindrical Equal Area (Spherical)', 0);

-- una tabella per paese (IDNAME di Countries), con le colonne che crea RefSysDatumDB.SetCountryList
CREATE TABLE WORLD ([ID] INTEGER PRIMARY KEY ASC, [TransformationName] CHAR, [ProjectionName] CHAR, [DatumName] CHAR,
    [EllipsoidName] CHAR, [MeridianName] CHAR, [ProjectionNumber] INTEGER, [Scale] DOUBLE, [FalseEast] DOUBLE, [FalseNorth] DOUBLE,
    [CentralMeridian] DOUBLE, [LatitudeOrigin] DOUBLE, [ParallelNorth] DOUBLE, [ParallelSouth] DOUBLE, [Azimut] DOUBLE, [RectG] DOUBLE,
    [MeridianOrigin] DOUBLE, [ScaleFactor] DOUBLE, [Tx] DOUBLE, [Ty] DOUBLE, [Tz] DOUBLE, [Rx] DOUBLE, [Ry] DOUBLE, [Rz] DOUBLE,
    [Epoch_year] INTEGER, [ScaleFactor_Year] DOUBLE, [Tx_Year] DOUBLE, [Ty_Year] DOUBLE, [Tz_Year] DOUBLE, [Rx_Year] DOUBLE, [Ry_Year] DOUBLE, [Rz_Year] DOUBLE,
    [MajorAxis] DOUBLE, [Flat] DOUBLE, [MeasureType] INTEGER, [StatePlane] INTEGER, [Cancel] INT);
CREATE TABLE ITA ([ID] INTEGER PRIMARY KEY ASC, [TransformationName] CHAR, [ProjectionName] CHAR, [DatumName] CHAR,
    [EllipsoidName] CHAR, [MeridianName] CHAR, [ProjectionNumber] INTEGER, [Scale] DOUBLE, [FalseEast] DOUBLE, [FalseNorth] DOUBLE,
    [CentralMeridian] DOUBLE, [LatitudeOrigin] DOUBLE, [ParallelNorth] DOUBLE, [ParallelSouth] DOUBLE, [Azimut] DOUBLE, [RectG] DOUBLE,
    [MeridianOrigin] DOUBLE, [ScaleFactor] DOUBLE, [Tx] DOUBLE, [Ty] DOUBLE, [Tz] DOUBLE, [Rx] DOUBLE, [Ry] DOUBLE, [Rz] DOUBLE,
    [Epoch_year] INTEGER, [ScaleFactor_Year] DOUBLE, [Tx_Year] DOUBLE, [Ty_Year] DOUBLE, [Tz_Year] DOUBLE, [Rx_Year] DOUBLE, [Ry_Year] DOUBLE, [Rz_Year] DOUBLE,
    [MajorAxis] DOUBLE, [Flat] DOUBLE, [MeasureType] INTEGER, [StatePlane] INTEGER, [Cancel] INT);
CREATE TABLE CHE ([ID] INTEGER PRIMARY KEY ASC, [TransformationName] CHAR, [ProjectionName] CHAR, [DatumName] CHAR,
    [EllipsoidName] CHAR, [MeridianName] CHAR, [ProjectionNumber] INTEGER, [Scale] DOUBLE, [FalseEast] DOUBLE, [FalseNorth] DOUBLE,
    [CentralMeridian] DOUBLE, [LatitudeOrigin] DOUBLE, [ParallelNorth] DOUBLE, [ParallelSouth] DOUBLE, [Azimut] DOUBLE, [RectG] DOUBLE,
    [MeridianOrigin] DOUBLE, [ScaleFactor] DOUBLE, [Tx] DOUBLE, [Ty] DOUBLE, [Tz] DOUBLE, [Rx] DOUBLE, [Ry] DOUBLE, [Rz] DOUBLE,
    [Epoch_year] INTEGER, [ScaleFactor_Year] DOUBLE, [Tx_Year] DOUBLE, [Ty_Year] DOUBLE, [Tz_Year] DOUBLE, [Rx_Year] DOUBLE, [Ry_Year] DOUBLE, [Rz_Year] DOUBLE,
    [MajorAxis] DOUBLE, [Flat] DOUBLE, [MeasureType] INTEGER, [StatePlane] INTEGER, [Cancel] INT);
CREATE TABLE NLD ([ID] INTEGER PRIMARY KEY ASC, [TransformationName] CHAR, [ProjectionName] CHAR, [DatumName] CHAR,
    [EllipsoidName] CHAR, [MeridianName] CHAR, [ProjectionNumber] INTEGER, [Scale] DOUBLE, [FalseEast] DOUBLE, [FalseNorth] DOUBLE,
    [CentralMeridian] DOUBLE, [LatitudeOrigin] DOUBLE, [ParallelNorth] DOUBLE, [ParallelSouth] DOUBLE, [Azimut] DOUBLE, [RectG] DOUBLE,
    [MeridianOrigin] DOUBLE, [ScaleFactor] DOUBLE, [Tx] DOUBLE, [Ty] DOUBLE, [Tz] DOUBLE, [Rx] DOUBLE, [Ry] DOUBLE, [Rz] DOUBLE,
    [Epoch_year] INTEGER, [ScaleFactor_Year] DOUBLE, [Tx_Year] DOUBLE, [Ty_Year] DOUBLE, [Tz_Year] DOUBLE, [Rx_Year] DOUBLE, [Ry_Year] DOUBLE, [Rz_Year] DOUBLE,
    [MajorAxis] DOUBLE, [Flat] DOUBLE, [MeasureType] INTEGER, [StatePlane] INTEGER, [Cancel] INT);
CREATE TABLE GBR ([ID] INTEGER PRIMARY KEY ASC, [TransformationName] CHAR, [ProjectionName] CHAR, [DatumName] CHAR,
    [EllipsoidName] CHAR, [MeridianName] CHAR, [ProjectionNumber] INTEGER, [Scale] DOUBLE, [FalseEast] DOUBLE, [FalseNorth] DOUBLE,
    [CentralMeridian] DOUBLE, [LatitudeOrigin] DOUBLE, [ParallelNorth] DOUBLE, [ParallelSouth] DOUBLE, [Azimut] DOUBLE, [RectG] DOUBLE,
    [MeridianOrigin] DOUBLE, [ScaleFactor] DOUBLE, [Tx] DOUBLE, [Ty] DOUBLE, [Tz] DOUBLE, [Rx] DOUBLE, [Ry] DOUBLE, [Rz] DOUBLE,
    [Epoch_year] INTEGER, [ScaleFactor_Year] DOUBLE, [Tx_Year] DOUBLE, [Ty_Year] DOUBLE, [Tz_Year] DOUBLE, [Rx_Year] DOUBLE, [Ry_Year] DOUBLE, [Rz_Year] DOUBLE,
    [MajorAxis] DOUBLE, [Flat] DOUBLE, [MeasureType] INTEGER, [StatePlane] INTEGER, [Cancel] INT);
CREATE TABLE FRA ([ID] INTEGER PRIMARY KEY ASC, [TransformationName] CHAR, [ProjectionName] CHAR, [DatumName] CHAR,
    [EllipsoidName] CHAR, [MeridianName] CHAR, [ProjectionNumber] INTEGER, [Scale] DOUBLE, [FalseEast] DOUBLE, [FalseNorth] DOUBLE,
    [CentralMeridian] DOUBLE, [LatitudeOrigin] DOUBLE, [ParallelNorth] DOUBLE, [ParallelSouth] DOUBLE, [Azimut] DOUBLE, [RectG] DOUBLE,
    [MeridianOrigin] DOUBLE, [ScaleFactor] DOUBLE, [Tx] DOUBLE, [Ty] DOUBLE, [Tz] DOUBLE, [Rx] DOUBLE, [Ry] DOUBLE, [Rz] DOUBLE,
    [Epoch_year] INTEGER, [ScaleFactor_Year] DOUBLE, [Tx_Year] DOUBLE, [Ty_Year] DOUBLE, [Tz_Year] DOUBLE, [Rx_Year] DOUBLE, [Ry_Year] DOUBLE, [Rz_Year] DOUBLE,
    [MajorAxis] DOUBLE, [Flat] DOUBLE, [MeasureType] INTEGER, [StatePlane] INTEGER, [Cancel] INT);
CREATE TABLE EUR ([ID] INTEGER PRIMARY KEY ASC, [TransformationName] CHAR, [ProjectionName] CHAR, [DatumName] CHAR,
    [EllipsoidName] CHAR, [MeridianName] CHAR, [ProjectionNumber] INTEGER, [Scale] DOUBLE, [FalseEast] DOUBLE, [FalseNorth] DOUBLE,
    [CentralMeridian] DOUBLE, [LatitudeOrigin] DOUBLE, [ParallelNorth] DOUBLE, [ParallelSouth] DOUBLE, [Azimut] DOUBLE, [RectG] DOUBLE,
    [MeridianOrigin] DOUBLE, [ScaleFactor] DOUBLE, [Tx] DOUBLE, [Ty] DOUBLE, [Tz] DOUBLE, [Rx] DOUBLE, [Ry] DOUBLE, [Rz] DOUBLE,
    [Epoch_year] INTEGER, [ScaleFactor_Year] DOUBLE, [Tx_Year] DOUBLE, [Ty_Year] DOUBLE, [Tz_Year] DOUBLE, [Rx_Year] DOUBLE, [Ry_Year] DOUBLE, [Rz_Year] DOUBLE,
    [MajorAxis] DOUBLE, [Flat] DOUBLE, [MeasureType] INTEGER, [StatePlane] INTEGER, [Cancel] INT);

-- WGS 84 / UTM: i 60 fusi nord e sud
WITH RECURSIVE Fusi(n) AS (SELECT 1 UNION ALL SELECT n + 1 FROM Fusi WHERE n < 60)
INSERT INTO WORLD SELECT n, 'TransversalMercator', 'UTM zone ' || n || 'N', 'WGS 84', 'WGS 84', 'Greenwich', 9807, 0.9996, 500000, 0,
    n * 6 - 183, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, 2000, 0, 0, 0, 0, 0, 0, 0, 6378137, 298.257223563, 9001, 0, 0 FROM Fusi;
WITH RECURSIVE Fusi(n) AS (SELECT 1 UNION ALL SELECT n + 1 FROM Fusi WHERE n < 60)
INSERT INTO WORLD SELECT 60 + n, 'TransversalMercator', 'UTM zone ' || n || 'S', 'WGS 84', 'WGS 84', 'Greenwich', 9807, 0.9996, 500000, 10000000,
    n * 6 - 183, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, 2000, 0, 0, 0, 0, 0, 0, 0, 6378137, 298.257223563, 9001, 0, 0 FROM Fusi;

-- Italia: Roma40 (Monte Mario) / Gauss-Boaga, ED50 / UTM, ETRF2000 (RDN2008) / UTM, WGS 84 / UTM
INSERT INTO ITA VALUES
 (1, 'TransversalMercator', 'Gauss-Boaga Fuso Ovest', 'Roma40', 'International 1924', 'Greenwich', 9807, 0.9996, 1500000, 0, 9, 0, 0, 0, 0, 0, 0, 11.68, 104.1, 49.1, 9.9, 0.971, -2.917, 0.714, 2000, 0, 0, 0, 0, 0, 0, 0, 6378388, 297, 9001, 0, 0),
 (2, 'TransversalMercator', 'Gauss-Boaga Fuso Est', 'Roma40', 'International 1924', 'Greenwich', 9807, 0.9996, 2520000, 0, 15, 0, 0, 0, 0, 0, 0, 11.68, 104.1, 49.1, 9.9, 0.971, -2.917, 0.714, 2000, 0, 0, 0, 0, 0, 0, 0, 6378388, 297, 9001, 0, 0),
 (3, 'TransversalMercator', 'UTM zone 32N', 'ED50', 'International 1924', 'Greenwich', 9807, 0.9996, 500000, 0, 9, 0, 0, 0, 0, 0, 0, 0, 87, 98, 121, 0, 0, 0, 2000, 0, 0, 0, 0, 0, 0, 0, 6378388, 297, 9001, 0, 0),
 (4, 'TransversalMercator', 'UTM zone 33N', 'ED50', 'International 1924', 'Greenwich', 9807, 0.9996, 500000, 0, 15, 0, 0, 0, 0, 0, 0, 0, 87, 98, 121, 0, 0, 0, 2000, 0, 0, 0, 0, 0, 0, 0, 6378388, 297, 9001, 0, 0),
 (5, 'TransversalMercator', 'UTM zone 34N', 'ED50', 'International 1924', 'Greenwich', 9807, 0.9996, 500000, 0, 21, 0, 0, 0, 0, 0, 0, 0, 87, 98, 121, 0, 0, 0, 2000, 0, 0, 0, 0, 0, 0, 0, 6378388, 297, 9001, 0, 0),
 (6, 'TransversalMercator', 'UTM zone 32N', 'ETRF2000', 'GRS 1980', 'Greenwich', 9807, 0.9996, 500000, 0, 9, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, 2008, 0, 0, 0, 0, 0, 0, 0, 6378137, 298.257222101, 9001, 0, 0),
 (7, 'TransversalMercator', 'UTM zone 33N', 'ETRF2000', 'GRS 1980', 'Greenwich', 9807, 0.9996, 500000, 0, 15, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, 2008, 0, 0, 0, 0, 0, 0, 0, 6378137, 298.257222101, 9001, 0, 0),
 (8, 'TransversalMercator', 'UTM zone 34N', 'ETRF2000', 'GRS 1980', 'Greenwich', 9807, 0.9996, 500000, 0, 21, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, 2008, 0, 0, 0, 0, 0, 0, 0, 6378137, 298.257222101, 9001, 0, 0),
 (9, 'TransversalMercator', 'UTM zone 32N', 'WGS 84', 'WGS 84', 'Greenwich', 9807, 0.9996, 500000, 0, 9, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, 2000, 0, 0, 0, 0, 0, 0, 0, 6378137, 298.257223563, 9001, 0, 0),
 (10, 'TransversalMercator', 'UTM zone 33N', 'WGS 84', 'WGS 84', 'Greenwich', 9807, 0.9996, 500000, 0, 15, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, 2000, 0, 0, 0, 0, 0, 0, 0, 6378137, 298.257223563, 9001, 0, 0);

-- Svizzera: CH1903 / LV03 (Rosenmund) e CH1903+ / LV95 (Hotine variante B)
INSERT INTO CHE VALUES
 (1, 'SwissObliqueMercator', 'LV03', 'CH1903', 'Bessel 1841', 'Greenwich', 9814, 1, 600000, 200000, 7.4395833333, 46.9524055556, 0, 0, 90, 90, 0, 0, -674.374, -15.056, -405.346, 0, 0, 0, 2000, 0, 0, 0, 0, 0, 0, 0, 6377397.155, 299.1528128, 9001, 0, 0),
 (2, 'HotineObliqueMercatorB', 'LV95', 'CH1903+', 'Bessel 1841', 'Greenwich', 9815, 1, 2600000, 1200000, 7.4395833333, 46.9524055556, 0, 0, 90, 90, 0, 0, -674.374, -15.056, -405.346, 0, 0, 0, 2000, 0, 0, 0, 0, 0, 0, 0, 6377397.155, 299.1528128, 9001, 0, 0);

-- Paesi Bassi: Amersfoort / RD New (stereografica obliqua)
INSERT INTO NLD VALUES
 (1, 'ObliqueStereographic', 'RD New', 'Amersfoort', 'Bessel 1841', 'Greenwich', 9809, 0.9999079, 155000, 463000, 5.3876388889, 52.1561605556, 0, 0, 0, 0, 0, -4.0725, -565.417, -50.3319, -465.552, -0.398957, 0.343988, -1.8774, 2000, 0, 0, 0, 0, 0, 0, 0, 6377397.155, 299.1528128, 9001, 0, 0);

-- Regno Unito: OSGB 1936 / British National Grid
INSERT INTO GBR VALUES
 (1, 'TransversalMercator', 'British National Grid', 'OSGB 1936', 'Airy 1830', 'Greenwich', 9807, 0.9996012717, 400000, -100000, -2, 49, 0, 0, 0, 0, 0, 20.489, -446.448, 125.157, -542.06, 0.15, 0.247, 0.842, 2000, 0, 0, 0, 0, 0, 0, 0, 6377563.396, 299.3249646, 9001, 0, 0);

-- Francia: RGF93 / Lambert-93 (conica conforme 2SP)
INSERT INTO FRA VALUES
 (1, 'LambertConic2SP', 'Lambert-93', 'RGF93', 'GRS 1980', 'Greenwich', 9802, 1, 700000, 6600000, 3, 46.5, 44, 49, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, 2000, 0, 0, 0, 0, 0, 0, 0, 6378137, 298.257222101, 9001, 0, 0);

-- Europa: ETRS89 / LAEA Europe
INSERT INTO EUR VALUES
 (1, 'LambertAzimuthalEqualArea', 'LAEA Europe', 'ETRS89', 'GRS 1980', 'Greenwich', 9820, 1, 4321000, 3210000, 10, 52, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, 2000, 0, 0, 0, 0, 0, 0, 0, 6378137, 298.257222101, 9001, 0, 0);
