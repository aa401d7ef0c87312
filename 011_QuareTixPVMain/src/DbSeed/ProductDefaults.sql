-- Default products and countries of the shipped product database (config/PVSol50.pvsdat), under the ids the program
-- looks for (QuareTix.Common.DBQuareTixDefaults): the company, a PV module with its cell type and an
-- inverter with one MPP tracker, so that a new project gets its module and inverter. Plain example
-- values; powers in kW, lengths in m, as the program reads them.
INSERT INTO [Company] ([ID], [IsUserDefined], [Version], [Name], [UpdatedAt], [CreatedAt], [ShortName], [CreatedBy])
VALUES ('5d0c3a6e-2f41-4b8a-9c1e-7a2b4f6d8e01', 0, 1, 'QuareTix', '2026-01-01 00:00:00', '2026-01-01 00:00:00', 'QuareTix', 'QuareTix');
INSERT INTO [PV_CellType] ([ID], [CellType], [Position], [UpdatedAt])
VALUES ('5d0c3a6e-2f41-4b8a-9c1e-7a2b4f6d8e03', 'Si polycrystalline', 1, '2026-01-01 00:00:00');

INSERT INTO [Product] ([ID], [Version], [Name], [CreatedBy], [CreatedAt], [UpdatedAt], [IsUserDefined], [ShortName], [Discontinued], [IsCorrupted], [FK_Products_CompanyID_ID], [FK_Products_ProductTypeID_ID])
VALUES ('5d0c3a6e-2f41-4b8a-9c1e-7a2b4f6d8e02', 1, 'Standard module 250 Wp', 'QuareTix', '2026-01-01 00:00:00', '2026-01-01 00:00:00', 0, 'STD 250', 0, 0, '5d0c3a6e-2f41-4b8a-9c1e-7a2b4f6d8e01', 'f26fe162-9c63-42de-b3a4-4c3de7e383cf');
INSERT INTO [Products_PVModule] ([ID], [SpecifiedOutputPower], [ModuleEfficiency], [Height], [Width], [DepthOfPanel], [WidthOfFrame],
  [ShortCircuitCurrent], [OpenCircuitVoltage], [VoltageCoefficient], [CurrentCoefficient], [MPP_Voltage], [MPP_Current], [MaxSysVoltage],
  [AlphaAbsorption], [EpsilonEmisson], [Weight], [IAM], [OutputpowerCoefficient], [Uoc2], [Isc2], [Umpp2], [Impp2], [G2],
  [StandardPartLoadOperation], [NegTolerance], [PosTolerance], [OnlyTransformerInverter], [IncreaseU0], [CellCount], [DiodeCount],
  [StandardCellConnection], [Framed], [HorizontalMounting], [RedEff200], [FK_PVModules_CellType_ID])
VALUES ('5d0c3a6e-2f41-4b8a-9c1e-7a2b4f6d8e02', 250, 15.3, 1.65, 0.99, 0.04, 0.035,
  8.8, 37.5, -120, 4.4, 30.3, 8.25, 1000,
  0.7, 0.85, 19, 0.05, -0.43, 35.9, 1.76, 29.6, 1.63, 200,
  1, 0, 5, 0, 0, 60, 3,
  1, 1, 0, 0, '5d0c3a6e-2f41-4b8a-9c1e-7a2b4f6d8e03');

INSERT INTO [Product] ([ID], [Version], [Name], [CreatedBy], [CreatedAt], [UpdatedAt], [IsUserDefined], [ShortName], [Discontinued], [IsCorrupted], [FK_Products_CompanyID_ID], [FK_Products_ProductTypeID_ID])
VALUES ('5d0c3a6e-2f41-4b8a-9c1e-7a2b4f6d8e04', 1, 'Standard inverter 5 kW', 'QuareTix', '2026-01-01 00:00:00', '2026-01-01 00:00:00', 0, 'STD 5000', 0, 0, '5d0c3a6e-2f41-4b8a-9c1e-7a2b4f6d8e01', '23e05c7c-3d32-48d5-8bdc-38c49e647c59');
INSERT INTO [Products_PVInvGridConn] ([ID], [DC_PowerRating], [MaxDC_Power], [AC_PowerRating], [MaxAC_Power], [FeedInFrom], [StandbyConsumption],
  [NightConsumption], [MatchingEtaMPP20], [MatchingEtaMPP100], [MaxInputVoltageDC], [MaxCurrentDC], [NominalVoltageDC], [EtaEU], [EtaCEC],
  [NumberOfPhases], [WithTransformer], [ChangeOfEtaDependentOnVoltage], [DC_InputCount], [DC_IsolationSwitch], [ParalellOperating])
VALUES ('5d0c3a6e-2f41-4b8a-9c1e-7a2b4f6d8e04', 5.2, 6.5, 5.0, 5.0, 10, 5,
  0.5, 99, 99.8, 600, 18, 360, 96.5, 96.5,
  1, 0, 0, 2, 1, 0);
INSERT INTO [InvMPP] ([ID], [MaxCurrentPerMPP_Tracker], [MaxPowerPerMPP_Tracker], [U_MPP_Min], [U_MPP_Max], [Postion], [FK_InvMpp_PVInvGridConns_ID])
VALUES ('5d0c3a6e-2f41-4b8a-9c1e-7a2b4f6d8e40', 18, 6.5, 175, 500, 1, '5d0c3a6e-2f41-4b8a-9c1e-7a2b4f6d8e04');
INSERT INTO [InvEfficiencyPoint] ([ID], [EtaX], [EtaY], [FK_InvEfficiencyPoints_PVInvGridConns_ID]) VALUES
  ('5d0c3a6e-2f41-4b8a-9c1e-7a2b4f6d8e41', 5, 90.0, '5d0c3a6e-2f41-4b8a-9c1e-7a2b4f6d8e04'),
  ('5d0c3a6e-2f41-4b8a-9c1e-7a2b4f6d8e42', 10, 94.0, '5d0c3a6e-2f41-4b8a-9c1e-7a2b4f6d8e04'),
  ('5d0c3a6e-2f41-4b8a-9c1e-7a2b4f6d8e43', 20, 96.0, '5d0c3a6e-2f41-4b8a-9c1e-7a2b4f6d8e04'),
  ('5d0c3a6e-2f41-4b8a-9c1e-7a2b4f6d8e46', 30, 96.5, '5d0c3a6e-2f41-4b8a-9c1e-7a2b4f6d8e04'),
  ('5d0c3a6e-2f41-4b8a-9c1e-7a2b4f6d8e44', 50, 97.0, '5d0c3a6e-2f41-4b8a-9c1e-7a2b4f6d8e04'),
  ('5d0c3a6e-2f41-4b8a-9c1e-7a2b4f6d8e45', 100, 96.5, '5d0c3a6e-2f41-4b8a-9c1e-7a2b4f6d8e04');

-- A second maker with a module, so that the module selections have a choice.
INSERT INTO [Company] ([ID], [IsUserDefined], [Version], [Name], [UpdatedAt], [CreatedAt], [ShortName], [CreatedBy])
VALUES ('5d0c3a6e-2f41-4b8a-9c1e-7a2b4f6d8e30', 0, 1, 'Example Solar', '2026-01-01 00:00:00', '2026-01-01 00:00:00', 'Example', 'QuareTix');
INSERT INTO [Product] ([ID], [Version], [Name], [CreatedBy], [CreatedAt], [UpdatedAt], [IsUserDefined], [ShortName], [Discontinued], [IsCorrupted], [FK_Products_CompanyID_ID], [FK_Products_ProductTypeID_ID])
VALUES ('5d0c3a6e-2f41-4b8a-9c1e-7a2b4f6d8e31', 1, 'Example module 300 Wp', 'QuareTix', '2026-01-01 00:00:00', '2026-01-01 00:00:00', 0, 'EX 300', 0, 0, '5d0c3a6e-2f41-4b8a-9c1e-7a2b4f6d8e30', 'f26fe162-9c63-42de-b3a4-4c3de7e383cf');
INSERT INTO [Products_PVModule] ([ID], [SpecifiedOutputPower], [ModuleEfficiency], [Height], [Width], [DepthOfPanel], [WidthOfFrame],
  [ShortCircuitCurrent], [OpenCircuitVoltage], [VoltageCoefficient], [CurrentCoefficient], [MPP_Voltage], [MPP_Current], [MaxSysVoltage],
  [AlphaAbsorption], [EpsilonEmisson], [Weight], [IAM], [OutputpowerCoefficient], [Uoc2], [Isc2], [Umpp2], [Impp2], [G2],
  [StandardPartLoadOperation], [NegTolerance], [PosTolerance], [OnlyTransformerInverter], [IncreaseU0], [CellCount], [DiodeCount],
  [StandardCellConnection], [Framed], [HorizontalMounting], [RedEff200], [FK_PVModules_CellType_ID])
VALUES ('5d0c3a6e-2f41-4b8a-9c1e-7a2b4f6d8e31', 300, 18.3, 1.66, 0.99, 0.035, 0.035,
  9.7, 39.8, -115, 4.9, 32.6, 9.2, 1000,
  0.7, 0.85, 18.5, 0.05, -0.39, 38.2, 1.94, 31.8, 1.82, 200,
  1, 0, 5, 0, 0, 60, 3,
  1, 1, 0, 0, '5d0c3a6e-2f41-4b8a-9c1e-7a2b4f6d8e03');

-- Countries of the regional settings and the project site (names translated by config/CountryCodesDeu.txt).
INSERT INTO [Country] ([ID], [Name], [UpdatedAt], [IsoCode], [IsoCode2]) VALUES
  ('5d0c3a6e-2f41-4b8a-9c1e-7a2b4f6d8e50', 'Germany', '2026-01-01 00:00:00', 'DEU', 'DE'),
  ('5d0c3a6e-2f41-4b8a-9c1e-7a2b4f6d8e51', 'Austria', '2026-01-01 00:00:00', 'AUT', 'AT'),
  ('5d0c3a6e-2f41-4b8a-9c1e-7a2b4f6d8e52', 'Switzerland', '2026-01-01 00:00:00', 'CHE', 'CH'),
  ('5d0c3a6e-2f41-4b8a-9c1e-7a2b4f6d8e53', 'Italy', '2026-01-01 00:00:00', 'ITA', 'IT'),
  ('5d0c3a6e-2f41-4b8a-9c1e-7a2b4f6d8e54', 'United Kingdom', '2026-01-01 00:00:00', 'GBR', 'GB'),
  ('5d0c3a6e-2f41-4b8a-9c1e-7a2b4f6d8e55', 'United States', '2026-01-01 00:00:00', 'USA', 'US');
