-- 集計区分 rows for the sample data's 保険区分 (stubs/orca/orca.sql)
INSERT INTO 集計区分 VALUES ('00', '国保', 1);
INSERT INTO 集計区分 VALUES ('01', '協会', 1);
INSERT INTO 集計区分 VALUES ('39', '後期高齢', 2);
INSERT INTO 集計区分 VALUES ('XX', '公費', 3);
