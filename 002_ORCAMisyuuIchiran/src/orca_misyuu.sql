-- 作業用データファイル（orca_misyuu）のテーブル。日付は文字列（yyyy/MM/dd）、金額の既定値は0。
CREATE TABLE 作業用未収金 (
    患者ID INTEGER,
    外来入院 TEXT,
    伝票番号 TEXT,
    伝票区分 TEXT,
    作成区分 TEXT,
    請求日 TEXT,
    発生日 TEXT,
    請求期間自 TEXT,
    請求期間至 TEXT,
    保険組番号 TEXT,
    保険区分 TEXT,
    集計区分 INTEGER,
    保険種類 TEXT,
    保険点数 INTEGER DEFAULT 0,
    保険負担金 INTEGER DEFAULT 0,
    適用外金額 INTEGER DEFAULT 0,
    適用外金額税込 INTEGER DEFAULT 0,
    適用外金額内消費税 INTEGER DEFAULT 0,
    自費金額 INTEGER DEFAULT 0,
    自費金額内消費税 INTEGER DEFAULT 0,
    調整金 INTEGER DEFAULT 0,
    保証金額 INTEGER DEFAULT 0,
    減免金額 INTEGER DEFAULT 0,
    請求金額 INTEGER DEFAULT 0,
    入金額計 INTEGER DEFAULT 0,
    自費入金相当分 INTEGER DEFAULT 0,
    保険入金相当分 INTEGER DEFAULT 0,
    マシン名 TEXT
);

CREATE TABLE 作業用患者 (
    患者番号 TEXT,
    患者ID INTEGER,
    氏名 TEXT,
    フリガナ TEXT,
    性別 TEXT,
    生年月日 TEXT,
    郵便番号 TEXT,
    住所 TEXT,
    電話 TEXT,
    電話２ TEXT,
    マシン名 TEXT,
    PRIMARY KEY (マシン名, 患者ID)
);

CREATE TABLE 集計区分 (
    保険区分 TEXT,
    名称 TEXT,
    集計区分 TEXT
);
