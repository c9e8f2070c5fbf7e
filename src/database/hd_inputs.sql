-- The input schema of the program: every table that its SQL reads, with the columns it reads,
-- and a small set of sample rows that gives every step of a run rows: three regions, three
-- fleets, calendar years 2005 and 2010, model years 2000, 2005 and 2010.
-- start-server.sh loads this file when the schema hd_inputs is absent.
CREATE DATABASE hd_inputs;
USE hd_inputs;


-- Regions: the run's region list reads gai and area; fcf_area picks fuel and sulfur rows.
CREATE TABLE geographic_regions (
  gai INT,
  area VARCHAR(45),
  fcf_area VARCHAR(45)
);

INSERT INTO geographic_regions (gai, area, fcf_area) VALUES
(1, 'Alpha', 'North'),
(7, 'Bravo', 'South'),
(12, 'Charlie', 'North');


-- Fleets and the class each step looks them up by.
CREATE TABLE vehicle_fleet_category (
  Inventory_Category VARCHAR(45),
  inventory_category_ab2gai VARCHAR(45),
  fleet_deter VARCHAR(45),
  vehicle_class_spd VARCHAR(45),
  EMFAC2007_category VARCHAR(45),
  Vehicle_class_ER VARCHAR(45),
  Inventory_Category_idle VARCHAR(45),
  Vehicle_class_brakewear VARCHAR(45),
  Vehicle_class_tirewear VARCHAR(45)
);

INSERT INTO vehicle_fleet_category (Inventory_Category, inventory_category_ab2gai, fleet_deter, vehicle_class_spd, EMFAC2007_category, Vehicle_class_ER, Inventory_Category_idle, Vehicle_class_brakewear, Vehicle_class_tirewear) VALUES
('T6_instate', 'T6', 'T6', 'T6', 'MHDT', 'T6', 'T6', 'HD', 'HD'),
('T6_CAIRP', 'T6', 'T6', 'T6', 'MHDT', 'T6', 'T6', 'HD', 'HD'),
('T7_tractor', 'T7', 'T7', 'T7', 'HHDT', 'T7', 'T7', 'HD', 'HD');


-- Population and miles per day by air basin; SFBAB is the old label of SFAB.
CREATE TABLE vmt_pop_w_rule_recession_040511 (
  CY INT,
  Fleet VARCHAR(45),
  Air_Basin VARCHAR(45),
  MY INT,
  Age INT,
  pm_control DOUBLE,
  pop DOUBLE,
  VMT DOUBLE
);

INSERT INTO vmt_pop_w_rule_recession_040511 (CY, Fleet, Air_Basin, MY, Age, pm_control, pop, VMT) VALUES
(2005, 'T6_instate', 'SFBAB', 2005, 0, 1.0, 800.0, 40000.0),
(2005, 'T6_instate', 'SFBAB', 2000, 5, 0.15, 1000.0, 50000.0),
(2005, 'T6_instate', 'SC', 2005, 0, 1.0, 1600.0, 80000.0),
(2005, 'T6_instate', 'SC', 2000, 5, 0.15, 2000.0, 100000.0),
(2005, 'T6_CAIRP', 'SFBAB', 2005, 0, 1.0, 160.0, 12800.0),
(2005, 'T6_CAIRP', 'SFBAB', 2000, 5, 0.15, 200.0, 16000.0),
(2005, 'T6_CAIRP', 'SC', 2005, 0, 1.0, 320.0, 25600.0),
(2005, 'T6_CAIRP', 'SC', 2000, 5, 0.15, 400.0, 32000.0),
(2005, 'T7_tractor', 'SFBAB', 2005, 0, 1.0, 400.0, 48000.0),
(2005, 'T7_tractor', 'SFBAB', 2000, 5, 0.15, 500.0, 60000.0),
(2005, 'T7_tractor', 'SC', 2005, 0, 1.0, 800.0, 96000.0),
(2005, 'T7_tractor', 'SC', 2000, 5, 0.15, 1000.0, 120000.0),
(2010, 'T6_instate', 'SFAB', 2010, 0, 1.0, 880.0, 44000.0),
(2010, 'T6_instate', 'SFAB', 2005, 5, 0.15, 1100.0, 55000.0),
(2010, 'T6_instate', 'SC', 2010, 0, 1.0, 1760.0, 88000.0),
(2010, 'T6_instate', 'SC', 2005, 5, 0.15, 2200.0, 110000.0),
(2010, 'T6_CAIRP', 'SFAB', 2010, 0, 1.0, 176.0, 14080.0),
(2010, 'T6_CAIRP', 'SFAB', 2005, 5, 0.15, 220.0, 17600.0),
(2010, 'T6_CAIRP', 'SC', 2010, 0, 1.0, 352.0, 28160.0),
(2010, 'T6_CAIRP', 'SC', 2005, 5, 0.15, 440.0, 35200.0),
(2010, 'T7_tractor', 'SFAB', 2010, 0, 1.0, 440.0, 52800.0),
(2010, 'T7_tractor', 'SFAB', 2005, 5, 0.15, 550.0, 66000.0),
(2010, 'T7_tractor', 'SC', 2010, 0, 1.0, 880.0, 105600.0),
(2010, 'T7_tractor', 'SC', 2005, 5, 0.15, 1100.0, 132000.0);


-- Share of a basin's activity in each region.
CREATE TABLE vmt_spatial_allocation_within_ab_avg (
  vehicle_class VARCHAR(45),
  AB VARCHAR(45),
  gai INT,
  Fraction_AB DOUBLE
);

INSERT INTO vmt_spatial_allocation_within_ab_avg (vehicle_class, AB, gai, Fraction_AB) VALUES
('T6', 'SFAB', 1, 0.6),
('T6', 'SFAB', 12, 0.4),
('T6', 'SC', 7, 1.0),
('T7', 'SFAB', 1, 0.5),
('T7', 'SFAB', 12, 0.5),
('T7', 'SC', 7, 1.0);


-- Share of each fleet's population that is in the state.
CREATE TABLE time_in_ca (
  Fleet VARCHAR(45),
  CY INT,
  fraction_in_ca DOUBLE
);

INSERT INTO time_in_ca (Fleet, CY, fraction_in_ca) VALUES
('T6_instate', 2005, 1.0),
('T6_instate', 2010, 1.0),
('T6_CAIRP', 2005, 0.5),
('T6_CAIRP', 2010, 0.5),
('T7_tractor', 2005, 0.8),
('T7_tractor', 2010, 0.8);


-- Year lookups: rate model year, sulfur year, port idle year and the idle range labels.
CREATE TABLE year_range (
  Year INT,
  er_my INT,
  cy_sulfur INT,
  idle_port_cy INT,
  idle_t7_cy VARCHAR(45),
  idle_t7_my VARCHAR(45),
  idle_aps_my VARCHAR(45)
);

INSERT INTO year_range (Year, er_my, cy_sulfur, idle_port_cy, idle_t7_cy, idle_t7_my, idle_aps_my) VALUES
(2000, 2000, 2000, 2000, 'pre 2008', 'pre 2008', 'pre 2008'),
(2005, 2005, 2005, 2005, 'pre 2008', 'pre 2008', 'pre 2008'),
(2010, 2010, 2010, 2010, '2008+', '2008+', '2008+');


-- Odometer by age, for deterioration.
CREATE TABLE accrual_rate_deter (
  Fleet_deter VARCHAR(45),
  vehicle_class_er VARCHAR(45),
  Age INT,
  ODO DOUBLE
);

INSERT INTO accrual_rate_deter (Fleet_deter, vehicle_class_er, Age, ODO) VALUES
('T6', 'T6', 0, 20000.0),
('T6', 'T6', 5, 150000.0),
('T7', 'T7', 0, 60000.0),
('T7', 'T7', 5, 500000.0);


-- Zero-mile rates and deterioration per 10000 miles (g/mi).
CREATE TABLE base_emission_factor (
  vehicle_class VARCHAR(45),
  MY INT,
  HC_ZM DOUBLE,
  HC_DR DOUBLE,
  CO_ZM DOUBLE,
  CO_DR DOUBLE,
  NOX_ZM DOUBLE,
  NOX_DR DOUBLE,
  PM_ZM DOUBLE,
  PM_DR DOUBLE,
  CO2_ZM DOUBLE,
  CO2_DR DOUBLE
);

INSERT INTO base_emission_factor (vehicle_class, MY, HC_ZM, HC_DR, CO_ZM, CO_DR, NOX_ZM, NOX_DR, PM_ZM, PM_DR, CO2_ZM, CO2_DR) VALUES
('T6', 2000, 0.5, 0.02, 2.0, 0.05, 8.0, 0.1, 0.3, 0.01, 1200.0, 0.0),
('T6', 2005, 0.4, 0.015, 1.8, 0.04, 6.0, 0.08, 0.2, 0.008, 1150.0, 0.0),
('T6', 2010, 0.1, 0.005, 0.5, 0.02, 2.0, 0.05, 0.02, 0.001, 1100.0, 0.0),
('T7', 2000, 0.75, 0.03, 3.0, 0.075, 12.0, 0.15, 0.45, 0.015, 1920.0, 0.0),
('T7', 2005, 0.6, 0.0225, 2.7, 0.06, 9.0, 0.12, 0.3, 0.012, 1840.0, 0.0),
('T7', 2010, 0.15, 0.0075, 0.75, 0.03, 3.0, 0.075, 0.03, 0.0015, 1760.0, 0.0);


-- Reflash adjustment of older engines' NOx.
CREATE TABLE reflash (
  vehicle_class VARCHAR(45),
  Calendar_Year INT,
  Model_Year INT,
  HC_AF DOUBLE,
  CO_AF DOUBLE,
  NOx_AF DOUBLE,
  PM_AF DOUBLE,
  CO2_AF DOUBLE
);

INSERT INTO reflash (vehicle_class, Calendar_Year, Model_Year, HC_AF, CO_AF, NOx_AF, PM_AF, CO2_AF) VALUES
('T6', 2005, 2005, 1.0, 1.0, 0.9, 1.0, 1.0),
('T6', 2005, 2000, 1.0, 1.0, 0.9, 1.0, 1.0),
('T6', 2010, 2010, 1.0, 1.0, 1.0, 1.0, 1.0),
('T6', 2010, 2005, 1.0, 1.0, 0.9, 1.0, 1.0),
('T7', 2005, 2005, 1.0, 1.0, 0.9, 1.0, 1.0),
('T7', 2005, 2000, 1.0, 1.0, 0.9, 1.0, 1.0),
('T7', 2010, 2010, 1.0, 1.0, 1.0, 1.0, 1.0),
('T7', 2010, 2005, 1.0, 1.0, 0.9, 1.0, 1.0);


-- Fuel correction by area, class, calendar year and model year.
CREATE TABLE fuel_correction_factor (
  Area VARCHAR(45),
  vehicle_class VARCHAR(45),
  Calendar_Year INT,
  Model_Year INT,
  HC_fcf DOUBLE,
  CO_fcf DOUBLE,
  NOX_fcf DOUBLE,
  PM_fcf DOUBLE,
  CO2_fcf DOUBLE
);

INSERT INTO fuel_correction_factor (Area, vehicle_class, Calendar_Year, Model_Year, HC_fcf, CO_fcf, NOX_fcf, PM_fcf, CO2_fcf) VALUES
('North', 'T6', 2005, 2005, 1.0, 1.0, 0.98, 1.0, 1.0),
('North', 'T6', 2005, 2000, 1.0, 1.0, 0.98, 1.0, 1.0),
('North', 'T6', 2010, 2010, 1.0, 1.0, 0.98, 1.0, 1.0),
('North', 'T6', 2010, 2005, 1.0, 1.0, 0.98, 1.0, 1.0),
('North', 'T7', 2005, 2005, 1.0, 1.0, 0.98, 1.0, 1.0),
('North', 'T7', 2005, 2000, 1.0, 1.0, 0.98, 1.0, 1.0),
('North', 'T7', 2010, 2010, 1.0, 1.0, 0.98, 1.0, 1.0),
('North', 'T7', 2010, 2005, 1.0, 1.0, 0.98, 1.0, 1.0),
('South', 'T6', 2005, 2005, 0.95, 1.0, 0.96, 0.99, 1.0),
('South', 'T6', 2005, 2000, 0.95, 1.0, 0.96, 0.99, 1.0),
('South', 'T6', 2010, 2010, 0.95, 1.0, 0.96, 0.99, 1.0),
('South', 'T6', 2010, 2005, 0.95, 1.0, 0.96, 0.99, 1.0),
('South', 'T7', 2005, 2005, 0.95, 1.0, 0.96, 0.99, 1.0),
('South', 'T7', 2005, 2000, 0.95, 1.0, 0.96, 0.99, 1.0),
('South', 'T7', 2010, 2010, 0.95, 1.0, 0.96, 0.99, 1.0),
('South', 'T7', 2010, 2005, 0.95, 1.0, 0.96, 0.99, 1.0);


-- Hourly temperature (F) and relative humidity (%); month 13 is summer, 14 winter.
CREATE TABLE temperature (
  gai INT,
  Month INT,
  Hour INT,
  temperature DOUBLE
);

CREATE TABLE humidity_relative (
  gai INT,
  Month INT,
  Hour INT,
  Humidity DOUBLE
);

INSERT INTO temperature (gai, Month, Hour, temperature) VALUES
(1, 1, 8, 55.0),
(1, 1, 17, 65.0),
(1, 2, 8, 57.0),
(1, 2, 17, 67.0),
(1, 3, 8, 59.0),
(1, 3, 17, 69.0),
(1, 4, 8, 61.0),
(1, 4, 17, 71.0),
(1, 5, 8, 63.0),
(1, 5, 17, 73.0),
(1, 6, 8, 65.0),
(1, 6, 17, 75.0),
(1, 7, 8, 67.0),
(1, 7, 17, 77.0),
(1, 8, 8, 69.0),
(1, 8, 17, 79.0),
(1, 9, 8, 71.0),
(1, 9, 17, 81.0),
(1, 10, 8, 73.0),
(1, 10, 17, 83.0),
(1, 11, 8, 75.0),
(1, 11, 17, 85.0),
(1, 12, 8, 77.0),
(1, 12, 17, 87.0),
(1, 13, 8, 85.0),
(1, 13, 17, 95.0),
(1, 14, 8, 38.0),
(1, 14, 17, 45.0),
(7, 1, 8, 60.0),
(7, 1, 17, 70.0),
(7, 2, 8, 62.0),
(7, 2, 17, 72.0),
(7, 3, 8, 64.0),
(7, 3, 17, 74.0),
(7, 4, 8, 66.0),
(7, 4, 17, 76.0),
(7, 5, 8, 68.0),
(7, 5, 17, 78.0),
(7, 6, 8, 70.0),
(7, 6, 17, 80.0),
(7, 7, 8, 72.0),
(7, 7, 17, 82.0),
(7, 8, 8, 74.0),
(7, 8, 17, 84.0),
(7, 9, 8, 76.0),
(7, 9, 17, 86.0),
(7, 10, 8, 78.0),
(7, 10, 17, 88.0),
(7, 11, 8, 80.0),
(7, 11, 17, 90.0),
(7, 12, 8, 82.0),
(7, 12, 17, 92.0),
(7, 13, 8, 85.0),
(7, 13, 17, 95.0),
(7, 14, 8, 38.0),
(7, 14, 17, 45.0),
(12, 1, 8, 55.0),
(12, 1, 17, 65.0),
(12, 2, 8, 57.0),
(12, 2, 17, 67.0),
(12, 3, 8, 59.0),
(12, 3, 17, 69.0),
(12, 4, 8, 61.0),
(12, 4, 17, 71.0),
(12, 5, 8, 63.0),
(12, 5, 17, 73.0),
(12, 6, 8, 65.0),
(12, 6, 17, 75.0),
(12, 7, 8, 67.0),
(12, 7, 17, 77.0),
(12, 8, 8, 69.0),
(12, 8, 17, 79.0),
(12, 9, 8, 71.0),
(12, 9, 17, 81.0),
(12, 10, 8, 73.0),
(12, 10, 17, 83.0),
(12, 11, 8, 75.0),
(12, 11, 17, 85.0),
(12, 12, 8, 77.0),
(12, 12, 17, 87.0),
(12, 13, 8, 85.0),
(12, 13, 17, 95.0),
(12, 14, 8, 38.0),
(12, 14, 17, 45.0);

INSERT INTO humidity_relative (gai, Month, Hour, Humidity) VALUES
(1, 1, 8, 70.0),
(1, 1, 17, 50.0),
(1, 2, 8, 70.0),
(1, 2, 17, 50.0),
(1, 3, 8, 70.0),
(1, 3, 17, 50.0),
(1, 4, 8, 70.0),
(1, 4, 17, 50.0),
(1, 5, 8, 70.0),
(1, 5, 17, 50.0),
(1, 6, 8, 70.0),
(1, 6, 17, 50.0),
(1, 7, 8, 70.0),
(1, 7, 17, 50.0),
(1, 8, 8, 70.0),
(1, 8, 17, 50.0),
(1, 9, 8, 70.0),
(1, 9, 17, 50.0),
(1, 10, 8, 70.0),
(1, 10, 17, 50.0),
(1, 11, 8, 70.0),
(1, 11, 17, 50.0),
(1, 12, 8, 70.0),
(1, 12, 17, 50.0),
(1, 13, 8, 70.0),
(1, 13, 17, 50.0),
(1, 14, 8, 70.0),
(1, 14, 17, 50.0),
(7, 1, 8, 70.0),
(7, 1, 17, 50.0),
(7, 2, 8, 70.0),
(7, 2, 17, 50.0),
(7, 3, 8, 70.0),
(7, 3, 17, 50.0),
(7, 4, 8, 70.0),
(7, 4, 17, 50.0),
(7, 5, 8, 70.0),
(7, 5, 17, 50.0),
(7, 6, 8, 70.0),
(7, 6, 17, 50.0),
(7, 7, 8, 70.0),
(7, 7, 17, 50.0),
(7, 8, 8, 70.0),
(7, 8, 17, 50.0),
(7, 9, 8, 70.0),
(7, 9, 17, 50.0),
(7, 10, 8, 70.0),
(7, 10, 17, 50.0),
(7, 11, 8, 70.0),
(7, 11, 17, 50.0),
(7, 12, 8, 70.0),
(7, 12, 17, 50.0),
(7, 13, 8, 70.0),
(7, 13, 17, 50.0),
(7, 14, 8, 70.0),
(7, 14, 17, 50.0),
(12, 1, 8, 70.0),
(12, 1, 17, 50.0),
(12, 2, 8, 70.0),
(12, 2, 17, 50.0),
(12, 3, 8, 70.0),
(12, 3, 17, 50.0),
(12, 4, 8, 70.0),
(12, 4, 17, 50.0),
(12, 5, 8, 70.0),
(12, 5, 17, 50.0),
(12, 6, 8, 70.0),
(12, 6, 17, 50.0),
(12, 7, 8, 70.0),
(12, 7, 17, 50.0),
(12, 8, 8, 70.0),
(12, 8, 17, 50.0),
(12, 9, 8, 70.0),
(12, 9, 17, 50.0),
(12, 10, 8, 70.0),
(12, 10, 17, 50.0),
(12, 11, 8, 70.0),
(12, 11, 17, 50.0),
(12, 12, 8, 70.0),
(12, 12, 17, 50.0),
(12, 13, 8, 70.0),
(12, 13, 17, 50.0),
(12, 14, 8, 70.0),
(12, 14, 17, 50.0);


-- Share of each fleet's activity by hour (%).
CREATE TABLE temporal_hr_d_truck (
  Inventory_Category VARCHAR(45),
  Hour INT,
  Percentage DOUBLE
);

INSERT INTO temporal_hr_d_truck (Inventory_Category, Hour, Percentage) VALUES
('T6_instate', 8, 60.0),
('T6_instate', 17, 40.0),
('T6_CAIRP', 8, 60.0),
('T6_CAIRP', 17, 40.0),
('T7_tractor', 8, 60.0),
('T7_tractor', 17, 40.0);


-- Speed bins, their speed regime and mid-point speed (mph), and the speed corrections.
CREATE TABLE speed_bin (
  Speed_Bin INT,
  Speed VARCHAR(45),
  Speed_bin_mp DOUBLE
);

INSERT INTO speed_bin (Speed_Bin, Speed, Speed_bin_mp) VALUES
(1, 'LOW', 5.0),
(2, 'LOW', 15.0),
(3, 'HIGH', 55.0);

CREATE TABLE speed_correction (
  vehicle_class_er VARCHAR(45),
  Model_Year INT,
  SPEED VARCHAR(45),
  HC_spd2 DOUBLE,
  HC_spd DOUBLE,
  HC_CON DOUBLE,
  CO_spd2 DOUBLE,
  CO_spd DOUBLE,
  CO_CON DOUBLE,
  NOX_spd2 DOUBLE,
  NOX_spd DOUBLE,
  NOX_CON DOUBLE,
  PM_spd2 DOUBLE,
  PM_spd DOUBLE,
  PM_CON DOUBLE,
  CO2_spd2 DOUBLE,
  CO2_spd DOUBLE,
  CO2_CON DOUBLE
);

INSERT INTO speed_correction (vehicle_class_er, Model_Year, SPEED, HC_spd2, HC_spd, HC_CON, CO_spd2, CO_spd, CO_CON, NOX_spd2, NOX_spd, NOX_CON, PM_spd2, PM_spd, PM_CON, CO2_spd2, CO2_spd, CO2_CON) VALUES
('T6', 2000, 'LOW', 0.001, 0.05, 1.5, 0.001, 0.05, 1.5, 0.001, 0.05, 1.5, 0.001, 0.05, 1.5, 0.0005, 0.02, 1.2),
('T6', 2000, 'HIGH', 0.0002, 0.02, 1.2, 0.0002, 0.02, 1.2, 0.0002, 0.02, 1.2, 0.0002, 0.02, 1.2, 0.0001, 0.005, 0.95),
('T6', 2005, 'LOW', 0.001, 0.05, 1.5, 0.001, 0.05, 1.5, 0.001, 0.05, 1.5, 0.001, 0.05, 1.5, 0.0005, 0.02, 1.2),
('T6', 2005, 'HIGH', 0.0002, 0.02, 1.2, 0.0002, 0.02, 1.2, 0.0002, 0.02, 1.2, 0.0002, 0.02, 1.2, 0.0001, 0.005, 0.95),
('T6', 2010, 'LOW', 0.001, 0.05, 1.5, 0.001, 0.05, 1.5, 0.001, 0.05, 1.5, 0.001, 0.05, 1.5, 0.0005, 0.02, 1.2),
('T6', 2010, 'HIGH', 0.0002, 0.02, 1.2, 0.0002, 0.02, 1.2, 0.0002, 0.02, 1.2, 0.0002, 0.02, 1.2, 0.0001, 0.005, 0.95),
('T7', 2000, 'LOW', 0.001, 0.05, 1.5, 0.001, 0.05, 1.5, 0.001, 0.05, 1.5, 0.001, 0.05, 1.5, 0.0005, 0.02, 1.2),
('T7', 2000, 'HIGH', 0.0002, 0.02, 1.2, 0.0002, 0.02, 1.2, 0.0002, 0.02, 1.2, 0.0002, 0.02, 1.2, 0.0001, 0.005, 0.95),
('T7', 2005, 'LOW', 0.001, 0.05, 1.5, 0.001, 0.05, 1.5, 0.001, 0.05, 1.5, 0.001, 0.05, 1.5, 0.0005, 0.02, 1.2),
('T7', 2005, 'HIGH', 0.0002, 0.02, 1.2, 0.0002, 0.02, 1.2, 0.0002, 0.02, 1.2, 0.0002, 0.02, 1.2, 0.0001, 0.005, 0.95),
('T7', 2010, 'LOW', 0.001, 0.05, 1.5, 0.001, 0.05, 1.5, 0.001, 0.05, 1.5, 0.001, 0.05, 1.5, 0.0005, 0.02, 1.2),
('T7', 2010, 'HIGH', 0.0002, 0.02, 1.2, 0.0002, 0.02, 1.2, 0.0002, 0.02, 1.2, 0.0002, 0.02, 1.2, 0.0001, 0.005, 0.95);


-- Speed profiles: calendar year to profile year, hour to period, period to speed bins (%).
CREATE TABLE speed_cy (
  GAI INT,
  CY INT,
  speed_cy INT,
  vehicle_class_spd VARCHAR(45)
);

INSERT INTO speed_cy (GAI, CY, speed_cy, vehicle_class_spd) VALUES
(1, 2005, 2008, 'T6'),
(1, 2005, 2008, 'T7'),
(1, 2010, 2008, 'T6'),
(1, 2010, 2008, 'T7'),
(7, 2005, 2008, 'T6'),
(7, 2005, 2008, 'T7'),
(7, 2010, 2008, 'T6'),
(7, 2010, 2008, 'T7'),
(12, 2005, 2008, 'T6'),
(12, 2005, 2008, 'T7'),
(12, 2010, 2008, 'T6'),
(12, 2010, 2008, 'T7');

CREATE TABLE speed_cy_gai_hr (
  gai INT,
  cy INT,
  vehicle_class_spd VARCHAR(45),
  period_code VARCHAR(45),
  Hr INT
);

INSERT INTO speed_cy_gai_hr (gai, cy, vehicle_class_spd, period_code, Hr) VALUES
(1, 2008, 'T6', 'AM', 8),
(1, 2008, 'T6', 'PM', 17),
(1, 2008, 'T7', 'AM', 8),
(1, 2008, 'T7', 'PM', 17),
(7, 2008, 'T6', 'AM', 8),
(7, 2008, 'T6', 'PM', 17),
(7, 2008, 'T7', 'AM', 8),
(7, 2008, 'T7', 'PM', 17),
(12, 2008, 'T6', 'AM', 8),
(12, 2008, 'T6', 'PM', 17),
(12, 2008, 'T7', 'AM', 8),
(12, 2008, 'T7', 'PM', 17);

CREATE TABLE speed_profile (
  GAI INT,
  vehicle_class_spd VARCHAR(45),
  calendar_year INT,
  period_code VARCHAR(45),
  Speed_Bin INT,
  Percentage DOUBLE
);

INSERT INTO speed_profile (GAI, vehicle_class_spd, calendar_year, period_code, Speed_Bin, Percentage) VALUES
(1, 'T6', 2008, 'AM', 1, 30.0),
(1, 'T6', 2008, 'AM', 2, 50.0),
(1, 'T6', 2008, 'AM', 3, 20.0),
(1, 'T6', 2008, 'PM', 1, 20.0),
(1, 'T6', 2008, 'PM', 2, 40.0),
(1, 'T6', 2008, 'PM', 3, 40.0),
(1, 'T7', 2008, 'AM', 1, 30.0),
(1, 'T7', 2008, 'AM', 2, 50.0),
(1, 'T7', 2008, 'AM', 3, 20.0),
(1, 'T7', 2008, 'PM', 1, 20.0),
(1, 'T7', 2008, 'PM', 2, 40.0),
(1, 'T7', 2008, 'PM', 3, 40.0),
(7, 'T6', 2008, 'AM', 1, 30.0),
(7, 'T6', 2008, 'AM', 2, 50.0),
(7, 'T6', 2008, 'AM', 3, 20.0),
(7, 'T6', 2008, 'PM', 1, 20.0),
(7, 'T6', 2008, 'PM', 2, 40.0),
(7, 'T6', 2008, 'PM', 3, 40.0),
(7, 'T7', 2008, 'AM', 1, 30.0),
(7, 'T7', 2008, 'AM', 2, 50.0),
(7, 'T7', 2008, 'AM', 3, 20.0),
(7, 'T7', 2008, 'PM', 1, 20.0),
(7, 'T7', 2008, 'PM', 2, 40.0),
(7, 'T7', 2008, 'PM', 3, 40.0),
(12, 'T6', 2008, 'AM', 1, 30.0),
(12, 'T6', 2008, 'AM', 2, 50.0),
(12, 'T6', 2008, 'AM', 3, 20.0),
(12, 'T6', 2008, 'PM', 1, 20.0),
(12, 'T6', 2008, 'PM', 2, 40.0),
(12, 'T6', 2008, 'PM', 3, 40.0),
(12, 'T7', 2008, 'AM', 1, 30.0),
(12, 'T7', 2008, 'AM', 2, 50.0),
(12, 'T7', 2008, 'AM', 3, 20.0),
(12, 'T7', 2008, 'PM', 1, 20.0),
(12, 'T7', 2008, 'PM', 2, 40.0),
(12, 'T7', 2008, 'PM', 3, 40.0);


-- Operating days per day of activity, by fleet.
CREATE TABLE operation_day (
  Fleet VARCHAR(45),
  operation_day DOUBLE
);

INSERT INTO operation_day (Fleet, operation_day) VALUES
('T6_instate', 1.0),
('T6_CAIRP', 1.0),
('T7_tractor', 1.25);


-- Diesel sulfur (ppm) by fuel area and year.
CREATE TABLE sulfur_content (
  fcf_area VARCHAR(45),
  CY_sulfur INT,
  sulfur_ppm DOUBLE
);

INSERT INTO sulfur_content (fcf_area, CY_sulfur, sulfur_ppm) VALUES
('North', 2000, 140.0),
('North', 2005, 15.0),
('North', 2010, 15.0),
('South', 2000, 140.0),
('South', 2005, 15.0),
('South', 2010, 15.0);


-- Idle rates (g/hr), their seasonal factors, and idle hours per day.
CREATE TABLE idle_emission_factor (
  vehicle_class_Abb VARCHAR(45),
  Model_Year INT,
  MY_Range VARCHAR(45),
  Fuel_Type VARCHAR(45),
  HC_IDLE DOUBLE,
  CO_IDLE DOUBLE,
  NOX_IDLE DOUBLE,
  PM_IDLE DOUBLE,
  CO2_IDLE DOUBLE
);

INSERT INTO idle_emission_factor (vehicle_class_Abb, Model_Year, MY_Range, Fuel_Type, HC_IDLE, CO_IDLE, NOX_IDLE, PM_IDLE, CO2_IDLE) VALUES
('T6', 2000, 'pre 2008', 'DSL', 2.0, 20.0, 40.0, 1.0, 4000.0),
('T6', 2005, 'pre 2008', 'DSL', 1.5, 15.0, 30.0, 0.75, 3800.0),
('T6', 2010, '2008+', 'DSL', 1.0, 10.0, 20.0, 0.5, 3600.0),
('T7', 2000, 'pre 2008', 'DSL', 2.0, 20.0, 40.0, 1.0, 5000.0),
('T7', 2005, 'pre 2008', 'DSL', 1.5, 15.0, 30.0, 0.75, 4800.0),
('T7', 2010, '2008+', 'DSL', 1.0, 10.0, 20.0, 0.5, 4600.0);

CREATE TABLE idle_factor (
  vehicle_class_Abb VARCHAR(45),
  Season VARCHAR(45),
  HC_ICF DOUBLE,
  CO_ICF DOUBLE,
  NOX_ICF DOUBLE,
  PM_ICF DOUBLE,
  CO2_ICF DOUBLE
);

INSERT INTO idle_factor (vehicle_class_Abb, Season, HC_ICF, CO_ICF, NOX_ICF, PM_ICF, CO2_ICF) VALUES
('T6', 'Summer', 1.2, 1.1, 1.3, 1.1, 1.1),
('T7', 'Summer', 1.2, 1.1, 1.3, 1.1, 1.1),
('T6', 'Winter', 1.5, 1.4, 1.0, 1.2, 1.0),
('T7', 'Winter', 1.5, 1.4, 1.0, 1.2, 1.0);

CREATE TABLE idle_hour (
  vehicle_class VARCHAR(45),
  hr DOUBLE
);

INSERT INTO idle_hour (vehicle_class, hr) VALUES
('T6', 1.5),
('T7', 3.0);

CREATE TABLE idle_time_port (
  Inventory_Category VARCHAR(45),
  CY INT,
  hr DOUBLE
);

INSERT INTO idle_time_port (Inventory_Category, CY, hr) VALUES
('T7_tractor', 2005, 0.5),
('T7_tractor', 2010, 0.4);

CREATE TABLE idle_t7_hr_avg (
  Calendar_year_range VARCHAR(45),
  Model_year_range VARCHAR(45),
  Inventory_Category_idle VARCHAR(45),
  hr_avg DOUBLE
);

INSERT INTO idle_t7_hr_avg (Calendar_year_range, Model_year_range, Inventory_Category_idle, hr_avg) VALUES
('pre 2008', 'pre 2008', 'T7', 2.0),
('2008+', 'pre 2008', 'T7', 1.5),
('2008+', '2008+', 'T7', 1.0);

CREATE TABLE idle_t7_sleeper (
  Calendar_year_range VARCHAR(45),
  Inventory_Category_idle VARCHAR(45),
  sleeper DOUBLE,
  sleeper_compliance DOUBLE
);

INSERT INTO idle_t7_sleeper (Calendar_year_range, Inventory_Category_idle, sleeper, sleeper_compliance) VALUES
('2008+', 'T7', 0.5, 0.8);

CREATE TABLE idle_aps_emission_rates (
  MY VARCHAR(45),
  HC DOUBLE,
  CO DOUBLE,
  NOx DOUBLE,
  pm DOUBLE,
  CO2 DOUBLE
);

INSERT INTO idle_aps_emission_rates (MY, HC, CO, NOx, pm, CO2) VALUES
('pre 2008', 1.0, 5.0, 8.0, 0.2, 1800.0),
('2008+', 0.5, 3.0, 4.0, 0.05, 1700.0);


-- Brake and tire wear PM (g/mi).
CREATE TABLE emission_rates_brakewear (
  Vehicle_Class VARCHAR(45),
  PM DOUBLE
);

INSERT INTO emission_rates_brakewear (Vehicle_Class, PM) VALUES
('HD', 0.013);

CREATE TABLE emission_rates_tirewear (
  Vehicle_Class VARCHAR(45),
  PM DOUBLE
);

INSERT INTO emission_rates_tirewear (Vehicle_Class, PM) VALUES
('HD', 0.009);


-- Layout of the result tables; the run copies it with CREATE TABLE ... LIKE.
CREATE TABLE emfac_hd_ei_output_template (
  Process VARCHAR(45),
  Area VARCHAR(45),
  GAI INT,
  CalYr INT,
  Season VARCHAR(45),
  Veh VARCHAR(45),
  Fuel VARCHAR(45),
  MdlYr VARCHAR(45),
  Speed_bin VARCHAR(45) NULL,
  pop_CA DOUBLE,
  VMT DOUBLE,
  NOx DOUBLE,
  PM10 DOUBLE,
  PM2_5 DOUBLE,
  TOG DOUBLE,
  ROG DOUBLE,
  CO DOUBLE,
  CO2 DOUBLE,
  SOx DOUBLE,
  Fuel_DSL DOUBLE NULL
);


-- The tables the Input Data tab lists; it reads the name from the second column.
CREATE TABLE input_table_list (
  id INT PRIMARY KEY,
  table_name VARCHAR(45)
);

INSERT INTO input_table_list (id, table_name) VALUES
(1, 'vmt_pop_w_rule_recession_040511'),
(2, 'vehicle_fleet_category'),
(3, 'vmt_spatial_allocation_within_ab_avg'),
(4, 'time_in_ca'),
(5, 'year_range'),
(6, 'accrual_rate_deter'),
(7, 'base_emission_factor'),
(8, 'reflash'),
(9, 'fuel_correction_factor'),
(10, 'geographic_regions'),
(11, 'temperature'),
(12, 'humidity_relative'),
(13, 'temporal_hr_d_truck'),
(14, 'speed_correction'),
(15, 'speed_bin'),
(16, 'speed_cy'),
(17, 'speed_cy_gai_hr'),
(18, 'speed_profile'),
(19, 'operation_day'),
(20, 'sulfur_content'),
(21, 'idle_emission_factor'),
(22, 'idle_factor'),
(23, 'idle_hour'),
(24, 'idle_time_port'),
(25, 'idle_t7_hr_avg'),
(26, 'idle_t7_sleeper'),
(27, 'idle_aps_emission_rates'),
(28, 'emission_rates_brakewear'),
(29, 'emission_rates_tirewear');


-- Notes on the input tables, read by procedure_gui.Table_description.
CREATE TABLE mysql_tables (
  Table_name VARCHAR(45),
  Table_description VARCHAR(255),
  sources VARCHAR(255),
  memo VARCHAR(255)
);

INSERT INTO mysql_tables (Table_name, Table_description, sources, memo) VALUES
('geographic_regions', 'Regions with their area name and fuel area', 'Sample data', ''),
('speed_bin', 'Speed bins, their speed regime and mid-point speed', 'Sample data', 'Speed in mph'),
('temperature', 'Hourly temperature by region and month', 'Sample data', 'Month 13 is summer, 14 winter');


-- A regional summary that procedure_ei.ei_sum_export_postprocess totals into
-- emfac_hd_ei_summary_output (no column list there, so its 19 columns keep this order).
CREATE TABLE emfac_hd_ei_summary (
  Process VARCHAR(45),
  Area VARCHAR(45),
  GAI INT,
  CalYr INT,
  Season VARCHAR(45),
  Veh VARCHAR(45),
  Fuel VARCHAR(45),
  MdlYr VARCHAR(45),
  pop_ca DOUBLE,
  vmt DOUBLE,
  NOx DOUBLE,
  PM10 DOUBLE,
  PM2_5 DOUBLE,
  TOG DOUBLE,
  ROG DOUBLE,
  CO DOUBLE,
  CO2 DOUBLE,
  SOx DOUBLE
);

INSERT INTO emfac_hd_ei_summary (Process, Area, GAI, CalYr, Season, Veh, Fuel, MdlYr, pop_ca, vmt, NOx, PM10, PM2_5, TOG, ROG, CO, CO2, SOx) VALUES
('RUNEX', 'Alpha', 1, 2010, 'a', 'T6_instate', 'DSL', '2005', 330.0, 16500.0, 0.1, 0.002, 0.0018, 0.006, 0.005, 0.02, 18.0, 0.0002),
('RUNEX', 'Alpha', 1, 2010, 'a', 'T6_instate', 'DSL', '2005', 330.0, 16500.0, 0.1, 0.002, 0.0018, 0.006, 0.005, 0.02, 18.0, 0.0002),
('IDLEX', 'Alpha', 1, 2010, 'a', 'T6_instate', 'DSL', '2005', 660.0, 0.0, 0.03, 0.0005, 0.0005, 0.002, 0.002, 0.01, 3.2, 3e-05),
('RUNEX', 'Bravo', 7, 2010, 'a', 'T6_instate', 'DSL', '2005', 2200.0, 110000.0, 0.6, 0.01, 0.009, 0.03, 0.03, 0.1, 110.0, 0.001);

CREATE TABLE emfac_hd_ei_summary_output (
  Process VARCHAR(45),
  Area VARCHAR(45),
  GAI INT,
  CalYr INT,
  Season VARCHAR(45),
  Veh VARCHAR(45),
  Fuel VARCHAR(45),
  MdlYr VARCHAR(45),
  Speed_bin VARCHAR(45),
  pop_ca DOUBLE,
  vmt DOUBLE,
  NOx DOUBLE,
  PM10 DOUBLE,
  PM2_5 DOUBLE,
  TOG DOUBLE,
  ROG DOUBLE,
  CO DOUBLE,
  CO2 DOUBLE,
  SOx DOUBLE
);
