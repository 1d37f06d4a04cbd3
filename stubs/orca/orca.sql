-- Stand-in for ORCA's database (README): only the tables and columns that the program's jobs read,
-- with a few sample rows. Dates are yyyymmdd text, as in ORCA.
CREATE TABLE tbl_ptinf (
    ptid numeric(10) PRIMARY KEY,
    kananame varchar(100),
    name varchar(100),
    sex char(1),
    birthday char(8),
    home_post varchar(7),
    home_adrs varchar(200),
    home_banti varchar(200),
    home_tel1 varchar(15),
    home_tel2 varchar(15),
    email varchar(100)
);

CREATE TABLE tbl_ptnum (
    ptid numeric(10) PRIMARY KEY,
    ptnum char(20)
);

CREATE TABLE tbl_hkncombi (
    ptid numeric(10),
    hkncombinum numeric(4),
    hknid numeric(10) DEFAULT 0,
    hknnum char(3),
    syu_tanseidoname varchar(40),
    koh1id numeric(10) DEFAULT 0,
    koh1hknnum char(3),
    koh1_tanseidoname varchar(40),
    PRIMARY KEY (ptid, hkncombinum)
);

-- createkbn: ' ' 外来, '1' 退院請求, '2' 定期請求, '3' は集計しない
CREATE TABLE tbl_syunou_main (
    ptid numeric(10),
    nyugaikbn char(1),
    denpnum numeric(7),
    denpjtikbn char(1),
    createkbn char(1),
    skystymd char(8),
    skyedymd char(8),
    hkncombinum char(4),
    total_hknten numeric(10) DEFAULT 0,
    hkntekmoney numeric(10) DEFAULT 0,
    total_tgmoney numeric(10) DEFAULT 0,
    total_tgmoney_tax numeric(10) DEFAULT 0,
    tgmoney_tax_sai numeric(10) DEFAULT 0,
    jihi_total numeric(10) DEFAULT 0,
    jihi_total_tax numeric(10) DEFAULT 0,
    jihi_tax numeric(10) DEFAULT 0,
    chosei numeric(10) DEFAULT 0,
    secmoney numeric(10) DEFAULT 0,
    discount_money numeric(10) DEFAULT 0,
    skymoney numeric(10) DEFAULT 0,
    nyukin_total numeric(10) DEFAULT 0,
    PRIMARY KEY (ptid, nyugaikbn, denpnum)
);

-- nyuhen_kbn: '1' 入金, '2' 返金
CREATE TABLE tbl_syumei (
    ptid numeric(10),
    nyugaikbn char(1),
    denpnum numeric(7),
    rennum numeric(3),
    nyuhen_ymd char(8),
    nyuhen_kbn char(1),
    nyuhen_money numeric(10) DEFAULT 0,
    PRIMARY KEY (ptid, nyugaikbn, denpnum, rennum)
);

INSERT INTO tbl_ptinf VALUES
 (1, 'ヤマダ タロウ', '山田 太郎', '1', '19600405', '8600001', '熊本市中央区', '1-1', '096-000-0001', '', ''),
 (2, 'サトウ ハナコ', '佐藤 花子', '2', '19751120', '8600002', '熊本市東区', '2-2', '096-000-0002', '090-0000-0002', ''),
 (3, 'スズキ イチロウ', '鈴木 一郎', '1', '19500101', '', '', '', '', '', ''),
 (4, 'タカハシ ミサキ', '高橋 美咲', '2', '19901231', '8600004', '熊本市北区', '', '096-000-0004', '', '');

INSERT INTO tbl_ptnum VALUES (1, '00001'), (2, '00002'), (3, '00003'), (4, '00004');

INSERT INTO tbl_hkncombi VALUES
 (1, 1, 1, '060', '国保', 0, '', ''),
 (2, 1, 2, '039', '後期高齢', 0, '', ''),
 (3, 1, 0, '', '', 5, '012', '生活保護'),
 (4, 1, 3, '001', '協会', 0, '', '');

-- 2026年12月の請求。基準日 2026/12/15 で見ると:
--  1001 全額入金済み / 1002 過入金（5000入金、自費1500・保険3000） / 2001 一部入金（1200）/ 2002 未入金
--  3001 入院・公費、12/20 の入金は基準日より後 / 4001 返金1000あり / 3000 期間外
INSERT INTO tbl_syunou_main (ptid, nyugaikbn, denpnum, denpjtikbn, createkbn, skystymd, skyedymd, hkncombinum,
    total_hknten, hkntekmoney, total_tgmoney, total_tgmoney_tax, jihi_total, skymoney, nyukin_total) VALUES
 (1, '2', 1001, '1', ' ', '20261203', '20261203', '0001', 1000, 3000, 0, 0, 0, 3000, 3000),
 (1, '2', 1002, '1', ' ', '20261210', '20261210', '0001', 1000, 3000, 1000, 1000, 500, 4500, 5000),
 (2, '2', 2001, '1', ' ', '20261205', '20261205', '0001', 1500, 3000, 1000, 1000, 500, 4500, 1200),
 (2, '2', 2002, '1', ' ', '20261214', '20261214', '0001', 700, 2000, 0, 0, 0, 2000, 0),
 (3, '1', 3001, '1', '1', '20261201', '20261212', '0001', 3500, 10000, 0, 0, 0, 10000, 10000),
 (3, '2', 3000, '1', ' ', '20261125', '20261125', '0001', 500, 1500, 0, 0, 0, 1500, 0),
 (4, '2', 4001, '1', ' ', '20261208', '20261208', '0001', 1000, 3000, 0, 0, 0, 3000, 2000);

INSERT INTO tbl_syumei VALUES
 (1, '2', 1001, 1, '20261203', '1', 3000),
 (1, '2', 1002, 1, '20261210', '1', 5000),
 (2, '2', 2001, 1, '20261205', '1', 1200),
 (2, '2', 2002, 1, '20261214', '1', 0),
 (3, '1', 3001, 1, '20261212', '1', 4000),
 (3, '1', 3001, 2, '20261220', '1', 6000),
 (3, '2', 3000, 1, '20261125', '1', 0),
 (4, '2', 4001, 1, '20261208', '1', 3000),
 (4, '2', 4001, 2, '20261209', '2', 1000);
