-- Default products and countries of the shipped product database (config/PVSol50.pvsdat), under the ids the program
-- looks for (QuareTix.Common.DBQuareTixDefaults): the company, a PV module with its cell type, an
-- inverter with one MPP tracker, a battery system and a feed-in and a demand tariff, so that a new project
-- gets its module and inverter, the battery system page its system and the economy page its tariffs.
-- Plain example values; powers in kW (battery products: W), lengths in m, as the program reads them.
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

-- The default battery system with the battery and battery inverter it is made of: lead-acid 12 V
-- blocks (6 cells of 2 V, 100 Ah at 10 h) on a 2 kW inverter for 24 V. Lookups of the battery:
-- lead-acid, solar battery, closed, tubular plate, "Norm 1". Capacity points: discharge time in h,
-- capacity in Ah; efficiencies as fractions.
INSERT INTO [Product] ([ID], [Version], [Name], [CreatedBy], [CreatedAt], [UpdatedAt], [IsUserDefined], [ShortName], [Discontinued], [IsCorrupted], [FK_Products_CompanyID_ID], [FK_Products_ProductTypeID_ID])
VALUES ('5d0c3a6e-2f41-4b8a-9c1e-7a2b4f6d8e05', 1, 'Standard battery 12 V 100 Ah', 'QuareTix', '2026-01-01 00:00:00', '2026-01-01 00:00:00', 0, 'STD 12-100', 0, 0, '5d0c3a6e-2f41-4b8a-9c1e-7a2b4f6d8e01', '21b5dc99-fe8a-4e6f-94b0-c94b7571c983');
INSERT INTO [Products_PVBattery] ([ID], [ChargeEfficiency], [DischargeEfficiency], [Selfdischarge], [RatedVoltage], [InternalResistance],
  [Length], [Width], [Height], [Weight], [LifeCycles], [NumberOfCellsSerie],
  [Products_PVBatteryBatteryTypes_ID], [Products_PVBatteryBatteryConstructions_ID], [Products_PVBatteryBatteryApplications_ID],
  [Products_PVBatteryBatteryNorms_ID], [Products_PVBatteryBatteryFenceConstructions_ID])
VALUES ('5d0c3a6e-2f41-4b8a-9c1e-7a2b4f6d8e05', 0.93, 0.93, 0.03, 2, 0.005,
  0.33, 0.17, 0.22, 30, 1200, 6,
  '32bbbdef-65db-447a-a73e-9487ebe6a3d7', '97cee3ba-8cc9-40f8-90b7-15e9a30188e1', '2e8b7849-2e5c-450c-a06f-49d286b0c970',
  '8655cd94-3313-43d0-b1fe-7fda2e61f633', '3f38815c-d819-4e78-bf11-0fb58b02c5fd');
INSERT INTO [BatterieCapacityCurrentPoints] ([ID], [Current], [Capacity], [FK_BatterieCapacityCurrentPoints_Products_PVBatteries_ID]) VALUES
  ('5d0c3a6e-2f41-4b8a-9c1e-7a2b4f6d8e60', 0.1666666667, 20, '5d0c3a6e-2f41-4b8a-9c1e-7a2b4f6d8e05'),
  ('5d0c3a6e-2f41-4b8a-9c1e-7a2b4f6d8e61', 0.5, 38, '5d0c3a6e-2f41-4b8a-9c1e-7a2b4f6d8e05'),
  ('5d0c3a6e-2f41-4b8a-9c1e-7a2b4f6d8e62', 1, 51, '5d0c3a6e-2f41-4b8a-9c1e-7a2b4f6d8e05'),
  ('5d0c3a6e-2f41-4b8a-9c1e-7a2b4f6d8e63', 5, 86, '5d0c3a6e-2f41-4b8a-9c1e-7a2b4f6d8e05'),
  ('5d0c3a6e-2f41-4b8a-9c1e-7a2b4f6d8e64', 10, 100, '5d0c3a6e-2f41-4b8a-9c1e-7a2b4f6d8e05'),
  ('5d0c3a6e-2f41-4b8a-9c1e-7a2b4f6d8e65', 100, 130, '5d0c3a6e-2f41-4b8a-9c1e-7a2b4f6d8e05');

INSERT INTO [Product] ([ID], [Version], [Name], [CreatedBy], [CreatedAt], [UpdatedAt], [IsUserDefined], [ShortName], [Discontinued], [IsCorrupted], [FK_Products_CompanyID_ID], [FK_Products_ProductTypeID_ID])
VALUES ('5d0c3a6e-2f41-4b8a-9c1e-7a2b4f6d8e06', 1, 'Standard battery inverter 2 kW', 'QuareTix', '2026-01-01 00:00:00', '2026-01-01 00:00:00', 0, 'STD BI 2000', 0, 0, '5d0c3a6e-2f41-4b8a-9c1e-7a2b4f6d8e01', 'd6d79834-50af-4765-ba39-9aa43aed240d');
INSERT INTO [Products_PVInvBidirectional] ([ID], [AC_RatedVoltage], [AC_RatedPower_25C], [AC_MaxGenCurrent], [Batt_MaxInputVoltage], [Batt_MinInputVoltage],
  [Batt_RatedInputVoltage], [Batt_MaxCurrent], [Consumption_WithoutLast], [Consumption_Standby], [AC_30MinPower], [AC_60MinPower],
  [MaxNumberParallel1Phase], [MaxNumberParallel2Phase], [MaxNumberParallel3Phase], [AC_RatedVoltageFrom], [AC_RatedVoltageTo])
VALUES ('5d0c3a6e-2f41-4b8a-9c1e-7a2b4f6d8e06', 230, 2000, 25, 31.2, 16.8,
  24, 90, 21, 6, 2500, 2250,
  3, 0, 1, 202, 253);
INSERT INTO [InvBiDirectEfficiencyPoints] ([ID], [ProductID], [EtaX], [EtaY]) VALUES
  ('5d0c3a6e-2f41-4b8a-9c1e-7a2b4f6d8e70', '5d0c3a6e-2f41-4b8a-9c1e-7a2b4f6d8e06', 0.05, 0.80),
  ('5d0c3a6e-2f41-4b8a-9c1e-7a2b4f6d8e71', '5d0c3a6e-2f41-4b8a-9c1e-7a2b4f6d8e06', 0.1, 0.87),
  ('5d0c3a6e-2f41-4b8a-9c1e-7a2b4f6d8e72', '5d0c3a6e-2f41-4b8a-9c1e-7a2b4f6d8e06', 0.2, 0.91),
  ('5d0c3a6e-2f41-4b8a-9c1e-7a2b4f6d8e73', '5d0c3a6e-2f41-4b8a-9c1e-7a2b4f6d8e06', 0.5, 0.93),
  ('5d0c3a6e-2f41-4b8a-9c1e-7a2b4f6d8e74', '5d0c3a6e-2f41-4b8a-9c1e-7a2b4f6d8e06', 1, 0.92);

INSERT INTO [Product] ([ID], [Version], [Name], [CreatedBy], [CreatedAt], [UpdatedAt], [IsUserDefined], [ShortName], [Discontinued], [IsCorrupted], [FK_Products_CompanyID_ID], [FK_Products_ProductTypeID_ID])
VALUES ('5d0c3a6e-2f41-4b8a-9c1e-7a2b4f6d8e07', 1, 'Standard battery system 2 kW', 'QuareTix', '2026-01-01 00:00:00', '2026-01-01 00:00:00', 0, 'STD BS 2000', 0, 0, '5d0c3a6e-2f41-4b8a-9c1e-7a2b4f6d8e01', '158f2ab5-07e6-4e3f-a4f3-3f3f99aae908');
INSERT INTO [Products_PVBatterieSystem] ([ID], [BatteryID], [NominalPower], [MaxCharge], [MaxDischarge], [BatteryVoltage], [NumberOfBatteriesParallel],
  [E0], [E25], [E50], [E75], [E100], [E125], [MaxSoc], [MinSoc], [SocMin], [SocBoostStart], [SocBoostEnd], [SocFloatStart], [SocFullEnd], [SocEqualEnd],
  [BoostDuration], [DurationFull], [DurationEqualisation], [CycleFull], [CycleEqualisation])
VALUES ('5d0c3a6e-2f41-4b8a-9c1e-7a2b4f6d8e07', '5d0c3a6e-2f41-4b8a-9c1e-7a2b4f6d8e05', 2000, 2200, 2200, 24, 1,
  0.8, 0.9, 0.95, 0.97, 0.98, 0.96, 0.95, 0.6, 0.2, 0.8, 0.9, 0.96, 0.97, 1,
  2, 5, 10, 14, 180);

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

-- Countries of the regional settings and the project site (names translated by config/CountryCodesDeu.txt);
-- Germany under the id that the tariff templates (PvDbContext.NewProductionTarif, NewDemandTarif) name.
INSERT INTO [Country] ([ID], [Name], [UpdatedAt], [IsoCode], [IsoCode2]) VALUES
  ('bcc8db97-cb0d-42a7-ace3-28ac3fde3b7f', 'Germany', '2026-01-01 00:00:00', 'DEU', 'DE'),
  ('5d0c3a6e-2f41-4b8a-9c1e-7a2b4f6d8e51', 'Austria', '2026-01-01 00:00:00', 'AUT', 'AT'),
  ('5d0c3a6e-2f41-4b8a-9c1e-7a2b4f6d8e52', 'Switzerland', '2026-01-01 00:00:00', 'CHE', 'CH'),
  ('5d0c3a6e-2f41-4b8a-9c1e-7a2b4f6d8e53', 'Italy', '2026-01-01 00:00:00', 'ITA', 'IT'),
  ('5d0c3a6e-2f41-4b8a-9c1e-7a2b4f6d8e54', 'United Kingdom', '2026-01-01 00:00:00', 'GBR', 'GB'),
  ('5d0c3a6e-2f41-4b8a-9c1e-7a2b4f6d8e55', 'United States', '2026-01-01 00:00:00', 'USA', 'US');

-- The states and the utility company that the tariff templates name (PvDbContext.NewProductionTarif,
-- NewDemandTarif), and the default feed-in and demand tariffs of Germany with them. Concepts and range
-- values of the templates' shape: the feed-in tariff one feed-in concept (0, unit key ct/kWh as TariffService
-- reads it) with one rate per kWh from 0 kWp (Key) for all of the energy (Range 100 %); the demand tariff
-- its base price (0), demand charge (1) and energy price (2) with one value each, those of NewDemandTarif.
-- A feed-in tariff saved in its window (TariffService.SaveProductionTariffViewModel) takes the utility company of
-- the empty id and, made new, its view model's default state (DefaultTariffs.NO_STATE): the rows "None" below.
INSERT INTO [State] ([ID], [CountryID], [Name], [CreatedBy], [CreatedAt], [UpdatedAt], [IsAvailable], [IsUserDefined]) VALUES
  ('1d8d9203-722f-4713-8654-32b77d9859d8', 'bcc8db97-cb0d-42a7-ace3-28ac3fde3b7f', 'Hamburg', 'QuareTix', '2026-01-01 00:00:00', '2026-01-01 00:00:00', 1, 0),
  ('8708874d-cd32-4677-8f57-06bd39ce7d06', 'bcc8db97-cb0d-42a7-ace3-28ac3fde3b7f', 'Rheinland-Pfalz', 'QuareTix', '2026-01-01 00:00:00', '2026-01-01 00:00:00', 1, 0),
  ('6a1c52e4-3b0d-4c5e-9a43-5e8b2f1d7c03', 'bcc8db97-cb0d-42a7-ace3-28ac3fde3b7f', 'None', 'QuareTix', '2026-01-01 00:00:00', '2026-01-01 00:00:00', 1, 0);
INSERT INTO [UtilityCompany] ([ID], [CountryID], [Name], [CreatedBy], [CreatedAt], [UpdatedAt], [IsAvailable], [IsUserDefined])
VALUES ('4885a48b-f7de-4dc9-a83e-3164592e460c', 'bcc8db97-cb0d-42a7-ace3-28ac3fde3b7f', 'Standard utility company', 'QuareTix', '2026-01-01 00:00:00', '2026-01-01 00:00:00', 1, 0);
INSERT INTO [UtilityCompany] ([ID], [CountryID], [Name], [CreatedBy], [CreatedAt], [UpdatedAt], [IsAvailable], [IsUserDefined])
VALUES ('00000000-0000-0000-0000-000000000000', 'bcc8db97-cb0d-42a7-ace3-28ac3fde3b7f', 'None', 'QuareTix', '2026-01-01 00:00:00', '2026-01-01 00:00:00', 1, 0);
INSERT INTO [Tariff] ([ID], [CountryID], [StateID], [City], [PayoutDuration], [ValidFrom], [CreatedBy], [CreatedAt], [UpdatedAt],
  [IsAvailable], [IsUserDefined], [UtilityCompanyID], [TypeOfCustomer], [Name], [IsDemandTariff]) VALUES
  ('5d0c3a6e-2f41-4b8a-9c1e-7a2b4f6d8e20', 'bcc8db97-cb0d-42a7-ace3-28ac3fde3b7f', '1d8d9203-722f-4713-8654-32b77d9859d8', '', 20, '2026-01-01 00:00:00', 'QuareTix', '2026-01-01 00:00:00', '2026-01-01 00:00:00',
   1, 0, '4885a48b-f7de-4dc9-a83e-3164592e460c', 0, 'Standard feed-in tariff', 0),
  ('5d0c3a6e-2f41-4b8a-9c1e-7a2b4f6d8e10', 'bcc8db97-cb0d-42a7-ace3-28ac3fde3b7f', '8708874d-cd32-4677-8f57-06bd39ce7d06', '', 0, '2026-01-01 00:00:00', 'QuareTix', '2026-01-01 00:00:00', '2026-01-01 00:00:00',
   1, 0, '4885a48b-f7de-4dc9-a83e-3164592e460c', 0, 'Standard demand tariff', 1);
INSERT INTO [TariffConcept] ([ID], [TariffID], [Concept], [TariffUnit]) VALUES
  ('5d0c3a6e-2f41-4b8a-9c1e-7a2b4f6d8e80', '5d0c3a6e-2f41-4b8a-9c1e-7a2b4f6d8e20', 0, 'ct/kWh'),
  ('5d0c3a6e-2f41-4b8a-9c1e-7a2b4f6d8e82', '5d0c3a6e-2f41-4b8a-9c1e-7a2b4f6d8e10', 0, '€/month'),
  ('5d0c3a6e-2f41-4b8a-9c1e-7a2b4f6d8e83', '5d0c3a6e-2f41-4b8a-9c1e-7a2b4f6d8e10', 1, '€/kW'),
  ('5d0c3a6e-2f41-4b8a-9c1e-7a2b4f6d8e84', '5d0c3a6e-2f41-4b8a-9c1e-7a2b4f6d8e10', 2, '€/kWh');
INSERT INTO [TariffRangeValue] ([ID], [ConceptID], [Range], [Key], [Value]) VALUES
  ('5d0c3a6e-2f41-4b8a-9c1e-7a2b4f6d8e81', '5d0c3a6e-2f41-4b8a-9c1e-7a2b4f6d8e80', 100, 0, 0.1301),
  ('5d0c3a6e-2f41-4b8a-9c1e-7a2b4f6d8e85', '5d0c3a6e-2f41-4b8a-9c1e-7a2b4f6d8e82', 0, 0, 5.90),
  ('5d0c3a6e-2f41-4b8a-9c1e-7a2b4f6d8e86', '5d0c3a6e-2f41-4b8a-9c1e-7a2b4f6d8e83', 0, 0, 0),
  ('5d0c3a6e-2f41-4b8a-9c1e-7a2b4f6d8e87', '5d0c3a6e-2f41-4b8a-9c1e-7a2b4f6d8e84', 0, 0, 0.2231);
