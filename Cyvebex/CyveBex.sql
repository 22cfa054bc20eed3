-- CyveBex.mdb: the program's database (an SQLite file here), schema and seed.
-- The database enforces no relations between its tables: the program keeps them in memory
-- and writes parents before children.
-- Nutrient values per 100 g and food weights: USDA Nutrient Database for Standard Reference.

BEGIN;

CREATE TABLE Recipe_Group (Recipe_Grp VARCHAR(20) PRIMARY KEY);
CREATE TABLE Recipe_Type (Recipe_Grp VARCHAR(20), Recipe_Typ VARCHAR(20), PRIMARY KEY (Recipe_Grp, Recipe_Typ));
CREATE TABLE Recipe_Type_Res (Recipe_Grp VARCHAR(20), Recipe_Typ VARCHAR(20), Recipe_Cod INT, PRIMARY KEY (Recipe_Grp, Recipe_Typ, Recipe_Cod));
CREATE TABLE Recipe (
  Calcium REAL,
  Calcium_A BIT,
  Carbohydrt REAL,
  Carbohydrt_A BIT,
  Cholestrl REAL,
  Cholestrl_A BIT,
  Comment VARCHAR(255),
  Cook_Time VARCHAR(50),
  Copper REAL,
  Copper_A BIT,
  Energ_Fat REAL,
  Energ_Fat_A BIT,
  Energ_Kcal REAL,
  Energ_Kcal_A BIT,
  FA_Mono REAL,
  FA_Mono_A BIT,
  FA_Poly REAL,
  FA_Poly_A BIT,
  FA_Sat REAL,
  FA_Sat_A BIT,
  Fiber_TD REAL,
  Fiber_TD_A BIT,
  Folate REAL,
  Folate_A BIT,
  Iron REAL,
  Iron_A BIT,
  Magnesium REAL,
  Magnesium_A BIT,
  Manganese REAL,
  Manganese_A BIT,
  Niacin REAL,
  Niacin_A BIT,
  Panto_acid REAL,
  Panto_acid_A BIT,
  Phosphorus REAL,
  Phosphorus_A BIT,
  Potassium REAL,
  Potassium_A BIT,
  Prep_Time VARCHAR(50),
  Preparat MEMO,
  Protein REAL,
  Protein_A BIT,
  Recipe VARCHAR(255),
  Recipe_Cod INT PRIMARY KEY,
  Riboflavin REAL,
  Riboflavin_A BIT,
  Scaled SMALLINT,
  Selenium REAL,
  Selenium_A BIT,
  Servings SMALLINT,
  Sodium REAL,
  Sodium_A BIT,
  Source VARCHAR(255),
  Sugar REAL,
  Sugar_A BIT,
  Thiamin REAL,
  Thiamin_A BIT,
  Tot_Lipid REAL,
  Tot_Lipid_A BIT,
  Vit_A REAL,
  Vit_A_A BIT,
  Vit_B12 REAL,
  Vit_B12_A BIT,
  Vit_B6 REAL,
  Vit_B6_A BIT,
  Vit_C REAL,
  Vit_C_A BIT,
  Vit_E REAL,
  Vit_E_A BIT,
  Zinc REAL,
  Zinc_A BIT);
CREATE TABLE Ingredient (Recipe_Cod INT, Ingred_Cod INT, Ingred_Num INT, Food_Code INT, Sequence INT, Quantity DOUBLE, Food_Descr VARCHAR(177), Unit VARCHAR(50), Fraction VARCHAR(20), PRIMARY KEY (Recipe_Cod, Ingred_Cod));
CREATE TABLE Nutrient (Nutr_Code INT PRIMARY KEY, Nutr_Num INT, Field VARCHAR(20), AvailableField VARCHAR(20), Abbrev VARCHAR(20), Unit VARCHAR(10), DailyValue REAL);
CREATE TABLE Daily_Values (DV_Code INT PRIMARY KEY, Age VARCHAR(20), Energ_Kcal REAL, Protein REAL, Tot_Lipid REAL, Carbohydrt REAL, Fiber_TD REAL, Calcium REAL, Phosphorus REAL, Iron REAL, Sodium REAL, Potassium REAL, Magnesium REAL, Zinc REAL, Copper REAL, Vit_A REAL, Vit_E REAL, Thiamin REAL, Riboflavin REAL, Niacin REAL, Panto_acid REAL, Vit_B6 REAL, Folate REAL, Vit_B12 REAL, Vit_C REAL, FA_Sat REAL, Cholestrl REAL);
CREATE TABLE Food_Group (FdGrp_Code VARCHAR(4) PRIMARY KEY, Food_Group VARCHAR(60));
CREATE TABLE Food (Food_Code INT PRIMARY KEY, FdGrp_Code VARCHAR(4), Food VARCHAR(177), Calcium REAL, Carbohydrt REAL, Cholestrl REAL, Copper REAL, Energ_Fat REAL, Energ_Kcal REAL, FA_Mono REAL, FA_Poly REAL, FA_Sat REAL, Fiber_TD REAL, Folate REAL, Iron REAL, Magnesium REAL, Manganese REAL, Niacin REAL, Panto_acid REAL, Phosphorus REAL, Potassium REAL, Protein REAL, Riboflavin REAL, Selenium REAL, Sodium REAL, Sugar REAL, Thiamin REAL, Tot_Lipid REAL, Vit_A REAL, Vit_B12 REAL, Vit_B6 REAL, Vit_C REAL, Vit_E REAL, Zinc REAL);
CREATE TABLE Weight (Food_Code INT, Sequence INT, Descript VARCHAR(77), Gm_Weight REAL, PRIMARY KEY (Food_Code, Sequence));
CREATE TABLE Param_General (SpellCheckOnSave BIT, DBCompactOnClose BIT, showToAddress SMALLINT);
CREATE TABLE Param_Search (LastSearch VARCHAR(255), LookVal VARCHAR(20), MatchVal VARCHAR(20));
CREATE TABLE Param_MMUnit (MMUnit VARCHAR(2), NBUnit VARCHAR(20), MMDescr VARCHAR(20));
CREATE TABLE Param_Mail (LogNum INT PRIMARY KEY, FromAddress VARCHAR(255), MailServer VARCHAR(255), ToAddress VARCHAR(255), ToLog VARCHAR(255));
-- Each ingredient with the nutrients per 100 g of its food, its weight and its food group.
CREATE VIEW IngredientFood AS SELECT I.Recipe_Cod, I.Ingred_Cod, I.Ingred_Num, I.Food_Code, I.Sequence, I.Quantity, I.Food_Descr, I.Unit, I.Fraction,
  F.Food, W.Descript, W.Gm_Weight, G.Food_Group, F.Calcium, F.Carbohydrt, F.Cholestrl, F.Copper, F.Energ_Fat, F.Energ_Kcal, F.FA_Mono, F.FA_Poly, F.FA_Sat, F.Fiber_TD, F.Folate, F.Iron, F.Magnesium, F.Manganese, F.Niacin, F.Panto_acid, F.Phosphorus, F.Potassium, F.Protein, F.Riboflavin, F.Selenium, F.Sodium, F.Sugar, F.Thiamin, F.Tot_Lipid, F.Vit_A, F.Vit_B12, F.Vit_B6, F.Vit_C, F.Vit_E, F.Zinc
  FROM ((Ingredient I LEFT JOIN Food F ON I.Food_Code = F.Food_Code) LEFT JOIN Weight W ON I.Food_Code = W.Food_Code AND I.Sequence = W.Sequence) LEFT JOIN Food_Group G ON F.FdGrp_Code = G.FdGrp_Code;

-- The nutrients in the order the main window reads them (Nutr_Code), with the food label's daily values.
INSERT INTO Nutrient VALUES (10, 1, 'Energ_Kcal', 'Energ_Kcal_A', 'Calories', 'kcal', 2000);
INSERT INTO Nutrient VALUES (20, 2, 'Protein', 'Protein_A', 'Protein', 'g', 50);
INSERT INTO Nutrient VALUES (30, 3, 'Tot_Lipid', 'Tot_Lipid_A', 'Fat', 'g', 65);
INSERT INTO Nutrient VALUES (40, 4, 'Carbohydrt', 'Carbohydrt_A', 'Carbs', 'g', 300);
INSERT INTO Nutrient VALUES (50, 5, 'Fiber_TD', 'Fiber_TD_A', 'Fiber', 'g', 25);
INSERT INTO Nutrient VALUES (60, 6, 'Calcium', 'Calcium_A', 'Calcium', 'mg', 1000);
INSERT INTO Nutrient VALUES (70, 7, 'Phosphorus', 'Phosphorus_A', 'Phosph.', 'mg', 1000);
INSERT INTO Nutrient VALUES (80, 8, 'Iron', 'Iron_A', 'Iron', 'mg', 18);
INSERT INTO Nutrient VALUES (90, 9, 'Sodium', 'Sodium_A', 'Sodium', 'mg', 2400);
INSERT INTO Nutrient VALUES (100, 10, 'Potassium', 'Potassium_A', 'Potass.', 'mg', 3500);
INSERT INTO Nutrient VALUES (110, 11, 'Magnesium', 'Magnesium_A', 'Magnes.', 'mg', 400);
INSERT INTO Nutrient VALUES (120, 12, 'Zinc', 'Zinc_A', 'Zinc', 'mg', 15);
INSERT INTO Nutrient VALUES (130, 13, 'Copper', 'Copper_A', 'Copper', 'mg', 2);
INSERT INTO Nutrient VALUES (140, 14, 'Manganese', 'Manganese_A', 'Mangan.', 'mg', 2);
INSERT INTO Nutrient VALUES (150, 15, 'Selenium', 'Selenium_A', 'Selen.', 'mcg', 70);
INSERT INTO Nutrient VALUES (160, 16, 'Vit_A', 'Vit_A_A', 'Vit A', 'IU', 5000);
INSERT INTO Nutrient VALUES (170, 17, 'Vit_E', 'Vit_E_A', 'Vit E', 'mg', 20);
INSERT INTO Nutrient VALUES (180, 18, 'Thiamin', 'Thiamin_A', 'Thiamin', 'mg', 1.5);
INSERT INTO Nutrient VALUES (190, 19, 'Riboflavin', 'Riboflavin_A', 'Ribofl.', 'mg', 1.7);
INSERT INTO Nutrient VALUES (200, 20, 'Niacin', 'Niacin_A', 'Niacin', 'mg', 20);
INSERT INTO Nutrient VALUES (210, 21, 'Panto_acid', 'Panto_acid_A', 'Panto.', 'mg', 10);
INSERT INTO Nutrient VALUES (220, 22, 'Vit_B6', 'Vit_B6_A', 'Vit B6', 'mg', 2);
INSERT INTO Nutrient VALUES (230, 23, 'Folate', 'Folate_A', 'Folate', 'mcg', 400);
INSERT INTO Nutrient VALUES (240, 24, 'Vit_B12', 'Vit_B12_A', 'Vit B12', 'mcg', 6);
INSERT INTO Nutrient VALUES (250, 25, 'Vit_C', 'Vit_C_A', 'Vit C', 'mg', 60);
INSERT INTO Nutrient VALUES (260, 26, 'FA_Sat', 'FA_Sat_A', 'Sat Fat', 'g', 20);
INSERT INTO Nutrient VALUES (270, 27, 'FA_Mono', 'FA_Mono_A', 'Mono Fat', 'g', 0);
INSERT INTO Nutrient VALUES (280, 28, 'FA_Poly', 'FA_Poly_A', 'Poly Fat', 'g', 0);
INSERT INTO Nutrient VALUES (290, 29, 'Cholestrl', 'Cholestrl_A', 'Chol.', 'mg', 300);
INSERT INTO Nutrient VALUES (300, 30, 'Sugar', 'Sugar_A', 'Sugars', 'g', 0);
INSERT INTO Nutrient VALUES (310, 31, 'Energ_Fat', 'Energ_Fat_A', 'Fat Cal', 'kcal', 0);

INSERT INTO Daily_Values (DV_Code, Age, Energ_Kcal, Protein, Tot_Lipid, Carbohydrt, Fiber_TD, Calcium, Phosphorus, Iron, Sodium, Potassium, Magnesium, Zinc, Copper, Vit_A, Vit_E, Thiamin, Riboflavin, Niacin, Panto_acid, Vit_B6, Folate, Vit_B12, Vit_C, FA_Sat, Cholestrl) VALUES (1, 'Adults, Children 4+', 2000, 50, 65, 300, 25, 1000, 1000, 18, 2400, 3500, 400, 15, 2, 5000, 20, 1.5, 1.7, 20, 10, 2, 400, 6, 60, 20, 300);
INSERT INTO Daily_Values (DV_Code, Age, Energ_Kcal, Protein, Tot_Lipid, Carbohydrt, Fiber_TD, Calcium, Phosphorus, Iron, Sodium, Potassium, Magnesium, Zinc, Copper, Vit_A, Vit_E, Thiamin, Riboflavin, Niacin, Panto_acid, Vit_B6, Folate, Vit_B12, Vit_C, FA_Sat, Cholestrl) VALUES (2, 'Children under 4', NULL, 16, NULL, NULL, NULL, 800, 800, 10, NULL, NULL, 200, 8, 1, 2500, 6.7, 0.7, 0.8, 9, 5, 0.7, 200, 3, 40, NULL, NULL);
INSERT INTO Daily_Values (DV_Code, Age, Energ_Kcal, Protein, Tot_Lipid, Carbohydrt, Fiber_TD, Calcium, Phosphorus, Iron, Sodium, Potassium, Magnesium, Zinc, Copper, Vit_A, Vit_E, Thiamin, Riboflavin, Niacin, Panto_acid, Vit_B6, Folate, Vit_B12, Vit_C, FA_Sat, Cholestrl) VALUES (3, 'Infants', NULL, 14, NULL, NULL, NULL, 600, 500, 15, NULL, NULL, 70, 5, 0.6, 1500, 3.3, 0.5, 0.6, 8, 3, 0.4, 100, 2, 35, NULL, NULL);
INSERT INTO Daily_Values (DV_Code, Age, Energ_Kcal, Protein, Tot_Lipid, Carbohydrt, Fiber_TD, Calcium, Phosphorus, Iron, Sodium, Potassium, Magnesium, Zinc, Copper, Vit_A, Vit_E, Thiamin, Riboflavin, Niacin, Panto_acid, Vit_B6, Folate, Vit_B12, Vit_C, FA_Sat, Cholestrl) VALUES (4, 'Pregnant, Lactating', NULL, 60, NULL, NULL, NULL, 1300, 1300, 18, NULL, NULL, 450, 15, 2, 8000, 20, 1.7, 2, 20, 10, 2.5, 800, 8, 60, NULL, NULL);

INSERT INTO Food_Group VALUES ('0100', 'Dairy and Egg Products');
INSERT INTO Food_Group VALUES ('0200', 'Spices and Herbs');
INSERT INTO Food_Group VALUES ('0400', 'Fats and Oils');
INSERT INTO Food_Group VALUES ('0500', 'Poultry Products');
INSERT INTO Food_Group VALUES ('0900', 'Fruits and Fruit Juices');
INSERT INTO Food_Group VALUES ('1100', 'Vegetables and Vegetable Products');
INSERT INTO Food_Group VALUES ('1900', 'Sweets');
INSERT INTO Food_Group VALUES ('2000', 'Cereal Grains and Pasta');

INSERT INTO Food (Food_Code, FdGrp_Code, Food, Calcium, Carbohydrt, Cholestrl, Copper, Energ_Fat, Energ_Kcal, FA_Mono, FA_Poly, FA_Sat, Fiber_TD, Folate, Iron, Magnesium, Manganese, Niacin, Panto_acid, Phosphorus, Potassium, Protein, Riboflavin, Selenium, Sodium, Sugar, Thiamin, Tot_Lipid, Vit_A, Vit_B12, Vit_B6, Vit_C, Vit_E, Zinc) VALUES (1001, '0100', 'Butter, salted', 24, 0.06, 215, 0.016, 730.0, 717, 21.021, 3.043, 51.368, 0, 3, 0.02, 2, 0.004, 0.042, 0.11, 24, 24, 0.85, 0.034, 1.0, 576, 0.06, 0.005, 81.11, 2499, 0.17, 0.003, 0, 2.32, 0.09);
INSERT INTO Food (Food_Code, FdGrp_Code, Food, Calcium, Carbohydrt, Cholestrl, Copper, Energ_Fat, Energ_Kcal, FA_Mono, FA_Poly, FA_Sat, Fiber_TD, Folate, Iron, Magnesium, Manganese, Niacin, Panto_acid, Phosphorus, Potassium, Protein, Riboflavin, Selenium, Sodium, Sugar, Thiamin, Tot_Lipid, Vit_A, Vit_B12, Vit_B6, Vit_C, Vit_E, Zinc) VALUES (1077, '0100', 'Milk, whole, 3.25% milkfat', 113, 4.8, 10, 0.025, 29.2, 61, 0.812, 0.195, 1.865, 0, 5, 0.03, 10, 0.004, 0.089, 0.373, 84, 132, 3.15, 0.169, 3.7, 43, 5.05, 0.046, 3.25, 162, 0.45, 0.036, 0, 0.07, 0.37);
INSERT INTO Food (Food_Code, FdGrp_Code, Food, Calcium, Carbohydrt, Cholestrl, Copper, Energ_Fat, Energ_Kcal, FA_Mono, FA_Poly, FA_Sat, Fiber_TD, Folate, Iron, Magnesium, Manganese, Niacin, Panto_acid, Phosphorus, Potassium, Protein, Riboflavin, Selenium, Sodium, Sugar, Thiamin, Tot_Lipid, Vit_A, Vit_B12, Vit_B6, Vit_C, Vit_E, Zinc) VALUES (1123, '0100', 'Egg, whole, raw, fresh', 56, 0.72, 372, 0.072, 85.6, 143, 3.658, 1.911, 3.126, 0, 47, 1.75, 12, 0.028, 0.075, 1.533, 198, 138, 12.56, 0.457, 30.7, 142, 0.37, 0.04, 9.51, 540, 0.89, 0.17, 0, 1.05, 1.29);
INSERT INTO Food (Food_Code, FdGrp_Code, Food, Calcium, Carbohydrt, Cholestrl, Copper, Energ_Fat, Energ_Kcal, FA_Mono, FA_Poly, FA_Sat, Fiber_TD, Folate, Iron, Magnesium, Manganese, Niacin, Panto_acid, Phosphorus, Potassium, Protein, Riboflavin, Selenium, Sodium, Sugar, Thiamin, Tot_Lipid, Vit_A, Vit_B12, Vit_B6, Vit_C, Vit_E, Zinc) VALUES (2030, '0200', 'Spices, pepper, black', 443, 63.95, 0, 1.33, 29.3, 251, 0.739, 0.998, 1.392, 25.3, 17, 9.71, 171, 12.753, 1.143, 1.399, 158, 1329, 10.39, 0.18, 4.9, 20, 0.64, 0.108, 3.26, 547, 0, 0.291, 0, 4.56, 1.19);
INSERT INTO Food (Food_Code, FdGrp_Code, Food, Calcium, Carbohydrt, Cholestrl, Copper, Energ_Fat, Energ_Kcal, FA_Mono, FA_Poly, FA_Sat, Fiber_TD, Folate, Iron, Magnesium, Manganese, Niacin, Panto_acid, Phosphorus, Potassium, Protein, Riboflavin, Selenium, Sodium, Sugar, Thiamin, Tot_Lipid, Vit_A, Vit_B12, Vit_B6, Vit_C, Vit_E, Zinc) VALUES (2047, '0200', 'Salt, table', 24, 0, 0, 0.03, 0, 0, 0, 0, 0, 0, 0, 0.33, 1, 0.1, 0, 0, 0, 8, 0, 0, 0.1, 38758, NULL, 0, 0, 0, 0, 0, 0, 0, 0.1);
INSERT INTO Food (Food_Code, FdGrp_Code, Food, Calcium, Carbohydrt, Cholestrl, Copper, Energ_Fat, Energ_Kcal, FA_Mono, FA_Poly, FA_Sat, Fiber_TD, Folate, Iron, Magnesium, Manganese, Niacin, Panto_acid, Phosphorus, Potassium, Protein, Riboflavin, Selenium, Sodium, Sugar, Thiamin, Tot_Lipid, Vit_A, Vit_B12, Vit_B6, Vit_C, Vit_E, Zinc) VALUES (4053, '0400', 'Oil, olive, salad or cooking', 1, 0, 0, 0, 900, 884, 72.961, 10.523, 13.808, 0, 0, 0.56, 0, 0, 0, 0, 0, 1, 0, 0, 0, 2, 0, 0, 100, 0, 0, 0, 0, 14.35, 0);
INSERT INTO Food (Food_Code, FdGrp_Code, Food, Calcium, Carbohydrt, Cholestrl, Copper, Energ_Fat, Energ_Kcal, FA_Mono, FA_Poly, FA_Sat, Fiber_TD, Folate, Iron, Magnesium, Manganese, Niacin, Panto_acid, Phosphorus, Potassium, Protein, Riboflavin, Selenium, Sodium, Sugar, Thiamin, Tot_Lipid, Vit_A, Vit_B12, Vit_B6, Vit_C, Vit_E, Zinc) VALUES (5062, '0500', 'Chicken, broilers or fryers, breast, meat only, raw', 11, 0, 58, 0.04, 11.2, 110, 0.3, 0.28, 0.33, 0, 4, 0.72, 28, 0.017, 11.79, 0.968, 196, 255, 23.09, 0.092, 17.8, 65, 0, 0.068, 1.24, 23, 0.38, 0.6, 1.2, 0.21, 0.8);
INSERT INTO Food (Food_Code, FdGrp_Code, Food, Calcium, Carbohydrt, Cholestrl, Copper, Energ_Fat, Energ_Kcal, FA_Mono, FA_Poly, FA_Sat, Fiber_TD, Folate, Iron, Magnesium, Manganese, Niacin, Panto_acid, Phosphorus, Potassium, Protein, Riboflavin, Selenium, Sodium, Sugar, Thiamin, Tot_Lipid, Vit_A, Vit_B12, Vit_B6, Vit_C, Vit_E, Zinc) VALUES (9003, '0900', 'Apples, raw, with skin', 6, 13.81, 0, 0.027, 1.5, 52, 0.007, 0.051, 0.028, 2.4, 3, 0.12, 5, 0.035, 0.091, 0.061, 11, 107, 0.26, 0.026, 0, 1, 10.39, 0.017, 0.17, 54, 0, 0.041, 4.6, 0.18, 0.04);
INSERT INTO Food (Food_Code, FdGrp_Code, Food, Calcium, Carbohydrt, Cholestrl, Copper, Energ_Fat, Energ_Kcal, FA_Mono, FA_Poly, FA_Sat, Fiber_TD, Folate, Iron, Magnesium, Manganese, Niacin, Panto_acid, Phosphorus, Potassium, Protein, Riboflavin, Selenium, Sodium, Sugar, Thiamin, Tot_Lipid, Vit_A, Vit_B12, Vit_B6, Vit_C, Vit_E, Zinc) VALUES (11124, '1100', 'Carrots, raw', 33, 9.58, 0, 0.045, 2.2, 41, 0.014, 0.117, 0.037, 2.8, 19, 0.3, 12, 0.143, 0.983, 0.273, 35, 320, 0.93, 0.058, 0.1, 69, 4.74, 0.066, 0.24, 16706, 0, 0.138, 5.9, 0.66, 0.24);
INSERT INTO Food (Food_Code, FdGrp_Code, Food, Calcium, Carbohydrt, Cholestrl, Copper, Energ_Fat, Energ_Kcal, FA_Mono, FA_Poly, FA_Sat, Fiber_TD, Folate, Iron, Magnesium, Manganese, Niacin, Panto_acid, Phosphorus, Potassium, Protein, Riboflavin, Selenium, Sodium, Sugar, Thiamin, Tot_Lipid, Vit_A, Vit_B12, Vit_B6, Vit_C, Vit_E, Zinc) VALUES (11215, '1100', 'Garlic, raw', 181, 33.06, 0, 0.299, 4.5, 149, 0.011, 0.249, 0.089, 2.1, 3, 1.7, 25, 1.672, 0.7, 0.596, 153, 401, 6.36, 0.11, 14.2, 17, 1.0, 0.2, 0.5, 9, 0, 1.235, 31.2, 0.08, 1.16);
INSERT INTO Food (Food_Code, FdGrp_Code, Food, Calcium, Carbohydrt, Cholestrl, Copper, Energ_Fat, Energ_Kcal, FA_Mono, FA_Poly, FA_Sat, Fiber_TD, Folate, Iron, Magnesium, Manganese, Niacin, Panto_acid, Phosphorus, Potassium, Protein, Riboflavin, Selenium, Sodium, Sugar, Thiamin, Tot_Lipid, Vit_A, Vit_B12, Vit_B6, Vit_C, Vit_E, Zinc) VALUES (11282, '1100', 'Onions, raw', 23, 9.34, 0, 0.039, 0.9, 40, 0.013, 0.017, 0.042, 1.7, 19, 0.21, 10, 0.129, 0.116, 0.123, 29, 146, 1.1, 0.027, 0.5, 4, 4.24, 0.046, 0.1, 2, 0, 0.12, 7.4, 0.02, 0.17);
INSERT INTO Food (Food_Code, FdGrp_Code, Food, Calcium, Carbohydrt, Cholestrl, Copper, Energ_Fat, Energ_Kcal, FA_Mono, FA_Poly, FA_Sat, Fiber_TD, Folate, Iron, Magnesium, Manganese, Niacin, Panto_acid, Phosphorus, Potassium, Protein, Riboflavin, Selenium, Sodium, Sugar, Thiamin, Tot_Lipid, Vit_A, Vit_B12, Vit_B6, Vit_C, Vit_E, Zinc) VALUES (11529, '1100', 'Tomatoes, red, ripe, raw, year round average', 10, 3.89, 0, 0.059, 1.8, 18, 0.031, 0.083, 0.028, 1.2, 15, 0.27, 11, 0.114, 0.594, 0.089, 24, 237, 0.88, 0.019, 0, 5, 2.63, 0.037, 0.2, 833, 0, 0.08, 13.7, 0.54, 0.17);
INSERT INTO Food (Food_Code, FdGrp_Code, Food, Calcium, Carbohydrt, Cholestrl, Copper, Energ_Fat, Energ_Kcal, FA_Mono, FA_Poly, FA_Sat, Fiber_TD, Folate, Iron, Magnesium, Manganese, Niacin, Panto_acid, Phosphorus, Potassium, Protein, Riboflavin, Selenium, Sodium, Sugar, Thiamin, Tot_Lipid, Vit_A, Vit_B12, Vit_B6, Vit_C, Vit_E, Zinc) VALUES (19335, '1900', 'Sugars, granulated', 1, 99.98, 0, 0.007, 0, 387, 0, 0, 0, 0, 0, 0.05, 0, 0.004, 0, 0, 0, 2, 0, 0.019, 0.6, 1, 99.91, 0, 0, 0, 0, 0, 0, 0, 0.01);
INSERT INTO Food (Food_Code, FdGrp_Code, Food, Calcium, Carbohydrt, Cholestrl, Copper, Energ_Fat, Energ_Kcal, FA_Mono, FA_Poly, FA_Sat, Fiber_TD, Folate, Iron, Magnesium, Manganese, Niacin, Panto_acid, Phosphorus, Potassium, Protein, Riboflavin, Selenium, Sodium, Sugar, Thiamin, Tot_Lipid, Vit_A, Vit_B12, Vit_B6, Vit_C, Vit_E, Zinc) VALUES (20044, '2000', 'Rice, white, long-grain, regular, raw, enriched', 28, 79.95, 0, 0.22, 5.9, 365, 0.206, 0.177, 0.18, 1.3, 231, 4.31, 25, 1.088, 4.192, 1.014, 115, 115, 7.13, 0.048, 15.1, 5, 0.12, 0.577, 0.66, 0, 0, 0.164, 0, 0.11, 1.09);
INSERT INTO Food (Food_Code, FdGrp_Code, Food, Calcium, Carbohydrt, Cholestrl, Copper, Energ_Fat, Energ_Kcal, FA_Mono, FA_Poly, FA_Sat, Fiber_TD, Folate, Iron, Magnesium, Manganese, Niacin, Panto_acid, Phosphorus, Potassium, Protein, Riboflavin, Selenium, Sodium, Sugar, Thiamin, Tot_Lipid, Vit_A, Vit_B12, Vit_B6, Vit_C, Vit_E, Zinc) VALUES (20081, '2000', 'Wheat flour, white, all-purpose, enriched, bleached', 15, 76.31, 0, 0.144, 8.8, 364, 0.087, 0.413, 0.155, 2.7, 291, 4.64, 22, 0.682, 5.904, 0.438, 108, 107, 10.33, 0.494, 33.9, 2, 0.27, 0.785, 0.98, 0, 0, 0.044, 0, 0.06, 0.7);

INSERT INTO Weight VALUES (1001, 1, '1 pat (1" sq, 1/3" high)', 5);
INSERT INTO Weight VALUES (1001, 2, '1 tbsp', 14.2);
INSERT INTO Weight VALUES (1001, 3, '1 cup', 227);
INSERT INTO Weight VALUES (1001, 4, '1 stick', 113);
INSERT INTO Weight VALUES (1077, 1, '1 cup', 244);
INSERT INTO Weight VALUES (1077, 2, '1 fl oz', 30.5);
INSERT INTO Weight VALUES (1077, 3, '1 quart', 976);
INSERT INTO Weight VALUES (1123, 1, '1 large', 50);
INSERT INTO Weight VALUES (1123, 2, '1 extra large', 56);
INSERT INTO Weight VALUES (1123, 3, '1 medium', 44);
INSERT INTO Weight VALUES (1123, 4, '1 cup (4.86 large eggs)', 243);
INSERT INTO Weight VALUES (2030, 1, '1 tsp, ground', 2.3);
INSERT INTO Weight VALUES (2030, 2, '1 tbsp, ground', 6.9);
INSERT INTO Weight VALUES (2030, 3, '1 dash', 0.1);
INSERT INTO Weight VALUES (2047, 1, '1 tsp', 6);
INSERT INTO Weight VALUES (2047, 2, '1 tbsp', 18);
INSERT INTO Weight VALUES (2047, 3, '1 dash', 0.4);
INSERT INTO Weight VALUES (4053, 1, '1 tbsp', 13.5);
INSERT INTO Weight VALUES (4053, 2, '1 cup', 216);
INSERT INTO Weight VALUES (4053, 3, '1 tsp', 4.5);
INSERT INTO Weight VALUES (5062, 1, '1/2 breast, bone and skin removed', 118);
INSERT INTO Weight VALUES (5062, 2, '1 lb', 453.6);
INSERT INTO Weight VALUES (9003, 1, '1 medium (2-3/4" dia)', 138);
INSERT INTO Weight VALUES (9003, 2, '1 cup, sliced', 109);
INSERT INTO Weight VALUES (11124, 1, '1 medium', 61);
INSERT INTO Weight VALUES (11124, 2, '1 cup, chopped', 128);
INSERT INTO Weight VALUES (11124, 3, '1 large (7-1/4" to 8-1/2" long)', 72);
INSERT INTO Weight VALUES (11215, 1, '1 clove', 3);
INSERT INTO Weight VALUES (11215, 2, '1 tsp', 2.8);
INSERT INTO Weight VALUES (11215, 3, '1 cup', 136);
INSERT INTO Weight VALUES (11282, 1, '1 cup, chopped', 160);
INSERT INTO Weight VALUES (11282, 2, '1 medium (2-1/2" dia)', 110);
INSERT INTO Weight VALUES (11282, 3, '1 tbsp chopped', 10);
INSERT INTO Weight VALUES (11529, 1, '1 medium whole (2-3/5" dia)', 123);
INSERT INTO Weight VALUES (11529, 2, '1 cup, chopped or sliced', 180);
INSERT INTO Weight VALUES (11529, 3, '1 slice, medium (1/4" thick)', 20);
INSERT INTO Weight VALUES (19335, 1, '1 tsp', 4.2);
INSERT INTO Weight VALUES (19335, 2, '1 cup', 200);
INSERT INTO Weight VALUES (19335, 3, '1 tbsp', 12.5);
INSERT INTO Weight VALUES (20044, 1, '1 cup', 185);
INSERT INTO Weight VALUES (20081, 1, '1 cup', 125);
INSERT INTO Weight VALUES (20081, 2, '1 tbsp', 7.8);

INSERT INTO Param_MMUnit VALUES ('x', 'serving', 'per serving');
INSERT INTO Param_MMUnit VALUES ('sm', 'small', 'small');
INSERT INTO Param_MMUnit VALUES ('md', 'medium', 'medium');
INSERT INTO Param_MMUnit VALUES ('lg', 'large', 'large');
INSERT INTO Param_MMUnit VALUES ('cn', 'can', 'can');
INSERT INTO Param_MMUnit VALUES ('pk', 'package', 'package');
INSERT INTO Param_MMUnit VALUES ('pn', 'pinch', 'pinch');
INSERT INTO Param_MMUnit VALUES ('dr', 'drop', 'drop');
INSERT INTO Param_MMUnit VALUES ('ds', 'dash', 'dash');
INSERT INTO Param_MMUnit VALUES ('ct', 'carton', 'carton');
INSERT INTO Param_MMUnit VALUES ('bn', 'bunch', 'bunch');
INSERT INTO Param_MMUnit VALUES ('sl', 'slice', 'slice');
INSERT INTO Param_MMUnit VALUES ('ea', 'each', 'each');
INSERT INTO Param_MMUnit VALUES ('t', 'tsp', 'teaspoon');
INSERT INTO Param_MMUnit VALUES ('ts', 'tsp', 'teaspoon');
INSERT INTO Param_MMUnit VALUES ('T', 'tbsp', 'tablespoon');
INSERT INTO Param_MMUnit VALUES ('tb', 'tbsp', 'tablespoon');
INSERT INTO Param_MMUnit VALUES ('fl', 'fl oz', 'fluid ounce');
INSERT INTO Param_MMUnit VALUES ('c', 'cup', 'cup');
INSERT INTO Param_MMUnit VALUES ('pt', 'pint', 'pint');
INSERT INTO Param_MMUnit VALUES ('qt', 'quart', 'quart');
INSERT INTO Param_MMUnit VALUES ('ga', 'gallon', 'gallon');
INSERT INTO Param_MMUnit VALUES ('oz', 'oz', 'ounce');
INSERT INTO Param_MMUnit VALUES ('lb', 'lb', 'pound');
INSERT INTO Param_MMUnit VALUES ('ml', 'milliliter', 'milliliter');
INSERT INTO Param_MMUnit VALUES ('cb', 'cubic cm', 'cubic cm');
INSERT INTO Param_MMUnit VALUES ('cl', 'centiliter', 'centiliter');
INSERT INTO Param_MMUnit VALUES ('dl', 'deciliter', 'deciliter');
INSERT INTO Param_MMUnit VALUES ('l', 'liter', 'liter');
INSERT INTO Param_MMUnit VALUES ('mg', 'milligram', 'milligram');
INSERT INTO Param_MMUnit VALUES ('cg', 'centigram', 'centigram');
INSERT INTO Param_MMUnit VALUES ('dg', 'decigram', 'decigram');
INSERT INTO Param_MMUnit VALUES ('kg', 'kilogram', 'kilogram');
INSERT INTO Param_MMUnit VALUES ('g', 'gram', 'gram');

INSERT INTO Param_General VALUES (0, 0, 10);
INSERT INTO Param_Search VALUES ('', 'Recipes', 'At Least One Word');
INSERT INTO Param_Mail VALUES (0, '', '', '', '');

INSERT INTO Recipe_Group VALUES ('Cuisine');
INSERT INTO Recipe_Type VALUES ('Cuisine', '(None)');
INSERT INTO Recipe_Type VALUES ('Cuisine', 'American');
INSERT INTO Recipe_Type VALUES ('Cuisine', 'French');
INSERT INTO Recipe_Type VALUES ('Cuisine', 'Italian');
INSERT INTO Recipe_Group VALUES ('Course');
INSERT INTO Recipe_Type VALUES ('Course', '(None)');
INSERT INTO Recipe_Type VALUES ('Course', 'Breakfast');
INSERT INTO Recipe_Type VALUES ('Course', 'Main Dish');
INSERT INTO Recipe_Type VALUES ('Course', 'Salad');
INSERT INTO Recipe_Type VALUES ('Course', 'Dessert');

INSERT INTO Recipe (Recipe_Cod, Recipe, Comment, Prep_Time, Cook_Time, Source, Servings, Scaled, Preparat, Calcium, Calcium_A, Carbohydrt, Carbohydrt_A, Cholestrl, Cholestrl_A, Copper, Copper_A, Energ_Fat, Energ_Fat_A, Energ_Kcal, Energ_Kcal_A, FA_Mono, FA_Mono_A, FA_Poly, FA_Poly_A, FA_Sat, FA_Sat_A, Fiber_TD, Fiber_TD_A, Folate, Folate_A, Iron, Iron_A, Magnesium, Magnesium_A, Manganese, Manganese_A, Niacin, Niacin_A, Panto_acid, Panto_acid_A, Phosphorus, Phosphorus_A, Potassium, Potassium_A, Protein, Protein_A, Riboflavin, Riboflavin_A, Selenium, Selenium_A, Sodium, Sodium_A, Sugar, Sugar_A, Thiamin, Thiamin_A, Tot_Lipid, Tot_Lipid_A, Vit_A, Vit_A_A, Vit_B12, Vit_B12_A, Vit_B6, Vit_B6_A, Vit_C, Vit_C_A, Vit_E, Vit_E_A, Zinc, Zinc_A) VALUES (1, 'Pancakes', 'Light and fluffy; serve with butter and syrup.', '10 min', '15 min', 'Family recipe', 4, 4, 'Mix the flour, sugar and salt. Beat the egg with the milk and the melted butter, stir into the dry ingredients until just moistened. Pour 1/4 cup of batter for each pancake onto a hot greased griddle; turn when bubbles form.', 102.961, 1, 42.6511, 1, 77.0225, 1, 0.0977, 1, 114.835, 1, 323.4667, 1, 3.3559, 1, 0.9052, 1, 7.3562, 1, 1.2656, 1, 146.4133, 1, 2.4228, 1, 19.658, 1, 0.3275, 1, 2.8492, 1, 0.6931, 1, 141.981, 1, 170.7348, 1, 8.9046, 1, 0.4218, 1, 22.6754, 1, 403.5353, 1, 7.152, 0, 0.4086, 1, 12.7645, 1, 457.1685, 1, 0.4725, 1, 0.0696, 1, 0.0, 1, 0.4598, 1, 0.7821, 1);
INSERT INTO Recipe_Type_Res VALUES ('Cuisine', 'American', 1);
INSERT INTO Recipe_Type_Res VALUES ('Course', 'Breakfast', 1);
INSERT INTO Ingredient VALUES (1, 1, 1, 20081, 1, 1.5, 'all-purpose flour', 'cup', '1 1/2');
INSERT INTO Ingredient VALUES (1, 2, 2, 19335, 3, 1.0, 'sugar', 'tbsp', '1');
INSERT INTO Ingredient VALUES (1, 3, 3, 2047, 1, 0.5, 'salt', 'tsp', '1/2');
INSERT INTO Ingredient VALUES (1, 4, 4, 1077, 1, 1.25, 'milk', 'cup', '1 1/4');
INSERT INTO Ingredient VALUES (1, 5, 5, 1123, 1, 1.0, 'egg', 'large', '1');
INSERT INTO Ingredient VALUES (1, 6, 6, 1001, 2, 3.0, 'butter, melted', 'tbsp', '3');

INSERT INTO Recipe (Recipe_Cod, Recipe, Comment, Prep_Time, Cook_Time, Source, Servings, Scaled, Preparat, Calcium, Calcium_A, Carbohydrt, Carbohydrt_A, Cholestrl, Cholestrl_A, Copper, Copper_A, Energ_Fat, Energ_Fat_A, Energ_Kcal, Energ_Kcal_A, FA_Mono, FA_Mono_A, FA_Poly, FA_Poly_A, FA_Sat, FA_Sat_A, Fiber_TD, Fiber_TD_A, Folate, Folate_A, Iron, Iron_A, Magnesium, Magnesium_A, Manganese, Manganese_A, Niacin, Niacin_A, Panto_acid, Panto_acid_A, Phosphorus, Phosphorus_A, Potassium, Potassium_A, Protein, Protein_A, Riboflavin, Riboflavin_A, Selenium, Selenium_A, Sodium, Sodium_A, Sugar, Sugar_A, Thiamin, Thiamin_A, Tot_Lipid, Tot_Lipid_A, Vit_A, Vit_A_A, Vit_B12, Vit_B12_A, Vit_B6, Vit_B6_A, Vit_C, Vit_C_A, Vit_E, Vit_E_A, Zinc, Zinc_A) VALUES (2, 'French Omelette', 'Cook quickly over high heat.', '5 min', '3 min', '', 1, 1, 'Beat the eggs with the milk, salt and pepper. Melt the butter in a small pan until it foams, pour in the eggs and stir briskly until they begin to set. Fold in thirds and slide onto a warm plate.', 122.412, 1, 2.6165, 1, 591.58, 1, 0.1193, 1, 240.9953, 1, 335.17, 1, 8.7204, 1, 3.3591, 1, 12.5535, 1, 0.0253, 1, 72.468, 1, 2.648, 1, 21.509, 1, 0.0569, 1, 0.1468, 1, 2.4303, 1, 326.186, 1, 252.029, 1, 19.9318, 1, 0.7421, 1, 47.3258, 1, 462.959, 1, 2.1044, 0, 0.0748, 1, 26.7771, 1, 1214.815, 1, 1.4964, 1, 0.2667, 1, 0.0, 1, 1.9303, 1, 2.0622, 1);
INSERT INTO Recipe_Type_Res VALUES ('Cuisine', 'French', 2);
INSERT INTO Recipe_Type_Res VALUES ('Course', 'Breakfast', 2);
INSERT INTO Ingredient VALUES (2, 1, 1, 1123, 1, 3.0, 'eggs', 'large', '3');
INSERT INTO Ingredient VALUES (2, 2, 2, 1077, 2, 1.0, 'milk', 'fl oz', '1');
INSERT INTO Ingredient VALUES (2, 3, 3, 1001, 2, 1.0, 'butter', 'tbsp', '1');
INSERT INTO Ingredient VALUES (2, 4, 4, 2047, 3, 1.0, 'salt', 'dash', '1');
INSERT INTO Ingredient VALUES (2, 5, 5, 2030, 3, 1.0, 'black pepper', 'dash', '1');

INSERT INTO Recipe (Recipe_Cod, Recipe, Comment, Prep_Time, Cook_Time, Source, Servings, Scaled, Preparat, Calcium, Calcium_A, Carbohydrt, Carbohydrt_A, Cholestrl, Cholestrl_A, Copper, Copper_A, Energ_Fat, Energ_Fat_A, Energ_Kcal, Energ_Kcal_A, FA_Mono, FA_Mono_A, FA_Poly, FA_Poly_A, FA_Sat, FA_Sat_A, Fiber_TD, Fiber_TD_A, Folate, Folate_A, Iron, Iron_A, Magnesium, Magnesium_A, Manganese, Manganese_A, Niacin, Niacin_A, Panto_acid, Panto_acid_A, Phosphorus, Phosphorus_A, Potassium, Potassium_A, Protein, Protein_A, Riboflavin, Riboflavin_A, Selenium, Selenium_A, Sodium, Sodium_A, Sugar, Sugar_A, Thiamin, Thiamin_A, Tot_Lipid, Tot_Lipid_A, Vit_A, Vit_A_A, Vit_B12, Vit_B12_A, Vit_B6, Vit_B6_A, Vit_C, Vit_C_A, Vit_E, Vit_E_A, Zinc, Zinc_A) VALUES (3, 'Chicken with Tomatoes and Rice', 'A one-pot supper.', '20 min', '40 min', '', 4, 4, 'Brown the chicken in the oil and set aside. Cook the onion and garlic until soft, add the tomatoes, rice, salt and pepper and 2 cups of water. Return the chicken, cover and simmer for 25 minutes until the rice is tender.', 48.0401, 1, 44.8936, 1, 65.772, 1, 0.2246, 1, 78.3113, 1, 388.3791, 1, 5.3957, 1, 1.1978, 1, 1.4368, 1, 2.4655, 1, 132.5674, 1, 3.233, 1, 58.0961, 1, 0.7399, 1, 15.9034, 1, 1.7089, 1, 311.4008, 1, 624.0809, 1, 30.839, 1, 0.1566, 1, 27.5975, 1, 663.94, 1, 4.1353, 0, 0.399, 1, 8.6983, 1, 778.2896, 1, 0.4309, 1, 0.8956, 1, 17.1188, 1, 1.7659, 1, 1.6546, 1);
INSERT INTO Recipe_Type_Res VALUES ('Cuisine', 'Italian', 3);
INSERT INTO Recipe_Type_Res VALUES ('Course', 'Main Dish', 3);
INSERT INTO Ingredient VALUES (3, 1, 1, 5062, 2, 1.0, 'chicken breast, cut in pieces', 'lb', '1');
INSERT INTO Ingredient VALUES (3, 2, 2, 4053, 1, 2.0, 'olive oil', 'tbsp', '2');
INSERT INTO Ingredient VALUES (3, 3, 3, 11282, 1, 1.0, 'onion, chopped', 'cup', '1');
INSERT INTO Ingredient VALUES (3, 4, 4, 11215, 1, 2.0, 'garlic, minced', 'clove', '2');
INSERT INTO Ingredient VALUES (3, 5, 5, 11529, 2, 2.0, 'tomatoes, chopped', 'cup', '2');
INSERT INTO Ingredient VALUES (3, 6, 6, 20044, 1, 1.0, 'long-grain rice', 'cup', '1');
INSERT INTO Ingredient VALUES (3, 7, 7, 2047, 1, 1.0, 'salt', 'tsp', '1');
INSERT INTO Ingredient VALUES (3, 8, 8, 2030, 1, 0.5, 'black pepper', 'tsp', '1/2');
INSERT INTO Ingredient VALUES (3, 9, 9, 0, 0, 2.0, 'water', 'cup', '2');

INSERT INTO Recipe (Recipe_Cod, Recipe, Comment, Prep_Time, Cook_Time, Source, Servings, Scaled, Preparat, Calcium, Calcium_A, Carbohydrt, Carbohydrt_A, Cholestrl, Cholestrl_A, Copper, Copper_A, Energ_Fat, Energ_Fat_A, Energ_Kcal, Energ_Kcal_A, FA_Mono, FA_Mono_A, FA_Poly, FA_Poly_A, FA_Sat, FA_Sat_A, Fiber_TD, Fiber_TD_A, Folate, Folate_A, Iron, Iron_A, Magnesium, Magnesium_A, Manganese, Manganese_A, Niacin, Niacin_A, Panto_acid, Panto_acid_A, Phosphorus, Phosphorus_A, Potassium, Potassium_A, Protein, Protein_A, Riboflavin, Riboflavin_A, Selenium, Selenium_A, Sodium, Sodium_A, Sugar, Sugar_A, Thiamin, Thiamin_A, Tot_Lipid, Tot_Lipid_A, Vit_A, Vit_A_A, Vit_B12, Vit_B12_A, Vit_B6, Vit_B6_A, Vit_C, Vit_C_A, Vit_E, Vit_E_A, Zinc, Zinc_A) VALUES (4, 'Carrot and Apple Salad', '', '15 min', '', '', 4, 4, 'Toss the carrots and apple with the lemon juice, oil, sugar and salt. Chill before serving.', 23.2583, 1, 11.9454, 1, 0.0, 1, 0.0382, 1, 32.3005, 1, 78.0785, 1, 2.4738, 1, 0.4476, 1, 0.4994, 1, 2.62, 1, 13.195, 1, 0.2532, 1, 9.406, 1, 0.1037, 1, 0.6605, 1, 0.1958, 1, 26.195, 1, 241.7777, 1, 0.6849, 1, 0.0463, 1, 0.0704, 1, 83.341, 1, 7.6672, 0, 0.0481, 1, 3.5873, 1, 10710.47, 1, 0.0, 1, 0.1025, 1, 5.363, 1, 0.9688, 1, 0.1676, 1);
INSERT INTO Recipe_Type_Res VALUES ('Course', 'Salad', 4);
INSERT INTO Ingredient VALUES (4, 1, 1, 11124, 2, 2.0, 'carrots, shredded', 'cup', '2');
INSERT INTO Ingredient VALUES (4, 2, 2, 9003, 1, 1.0, 'apple, cored and diced', 'medium', '1');
INSERT INTO Ingredient VALUES (4, 3, 3, 0, 0, 1.0, 'lemon juice', 'tbsp', '1');
INSERT INTO Ingredient VALUES (4, 4, 4, 4053, 1, 1.0, 'olive oil', 'tbsp', '1');
INSERT INTO Ingredient VALUES (4, 5, 5, 19335, 1, 1.0, 'sugar', 'tsp', '1');
INSERT INTO Ingredient VALUES (4, 6, 6, 2047, 3, 1.0, 'salt', 'dash', '1');

INSERT INTO Recipe (Recipe_Cod, Recipe, Comment, Prep_Time, Cook_Time, Source, Servings, Scaled, Preparat, Calcium, Calcium_A, Carbohydrt, Carbohydrt_A, Cholestrl, Cholestrl_A, Copper, Copper_A, Energ_Fat, Energ_Fat_A, Energ_Kcal, Energ_Kcal_A, FA_Mono, FA_Mono_A, FA_Poly, FA_Poly_A, FA_Sat, FA_Sat_A, Fiber_TD, Fiber_TD_A, Folate, Folate_A, Iron, Iron_A, Magnesium, Magnesium_A, Manganese, Manganese_A, Niacin, Niacin_A, Panto_acid, Panto_acid_A, Phosphorus, Phosphorus_A, Potassium, Potassium_A, Protein, Protein_A, Riboflavin, Riboflavin_A, Selenium, Selenium_A, Sodium, Sodium_A, Sugar, Sugar_A, Thiamin, Thiamin_A, Tot_Lipid, Tot_Lipid_A, Vit_A, Vit_A_A, Vit_B12, Vit_B12_A, Vit_B6, Vit_B6_A, Vit_C, Vit_C_A, Vit_E, Vit_E_A, Zinc, Zinc_A) VALUES (5, 'Apple Crisp', 'Serve warm.', '20 min', '45 min', '', 6, 6, 'Slice the apples into a buttered baking dish and sprinkle with the cinnamon. Rub the flour, sugar and butter together until crumbly and spread over the apples. Bake at 350 F for 45 minutes.', 9.5192, 1, 37.3232, 1, 20.3354, 1, 0.0425, 1, 71.3425, 1, 218.0729, 1, 2.0037, 1, 0.3778, 1, 4.9005, 1, 2.4892, 1, 33.3562, 1, 0.604, 1, 7.0808, 1, 0.1043, 1, 0.7027, 1, 0.1121, 1, 23.64, 1, 112.1892, 1, 1.3956, 1, 0.0818, 1, 3.7258, 1, 55.775, 1, 26.2443, 1, 0.0979, 1, 7.9301, 1, 286.0437, 1, 0.0161, 1, 0.0426, 1, 4.232, 1, 0.3913, 1, 0.1199, 1);
INSERT INTO Recipe_Type_Res VALUES ('Cuisine', 'American', 5);
INSERT INTO Recipe_Type_Res VALUES ('Course', 'Dessert', 5);
INSERT INTO Ingredient VALUES (5, 1, 1, 9003, 1, 4.0, 'apples, peeled and sliced', 'medium', '4');
INSERT INTO Ingredient VALUES (5, 2, 2, 19335, 2, 0.5, 'sugar', 'cup', '1/2');
INSERT INTO Ingredient VALUES (5, 3, 3, 20081, 1, 0.5, 'all-purpose flour', 'cup', '1/2');
INSERT INTO Ingredient VALUES (5, 4, 4, 1001, 3, 0.25, 'butter', 'cup', '1/4');
INSERT INTO Ingredient VALUES (5, 5, 5, 0, 0, 1.0, 'cinnamon', 'tsp', '1');

COMMIT;
