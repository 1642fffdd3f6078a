-- Stand-in for the host program's database (what 001_NorrotoSsSmartcat reads and writes on
-- PostgreSQL; replaces the database the installed host application brings). Loaded by start.sh
-- into database scmain (owner scmain). Columns are the ones the callers name: entity classes
-- (Entity/DatabaseEntityBase/*.vb), Utility/SqlExecuteUtility.vb, SqlCheckUtility.vb and
-- Manager/DatabaseEntityManagerBase/*.vb. Dates are kept as text, as the code writes and reads
-- them ('yyyy/MM/dd HH:mm:ss', 'YYYY/MM/DD').

-- PgEntityManagerPub.GetNextSequence: SELECT nextval('M_HANYO_M_UPD_SEQ')
CREATE SEQUENCE m_hanyo_m_upd_seq;

-- general master header: SqlExecuteUtility.GetSql (delete / INSERT)
CREATE TABLE m_hanyo_h (
  hanyo_code    varchar(50) NOT NULL PRIMARY KEY,
  add_date_time varchar(19),
  upd_date_time varchar(19),
  hanyo_name    varchar(200)
);

-- general master detail: SqlExecuteUtility.GetSql (select max(hanyo_key)+1 ...), SqlCheckUtility,
-- PgEntityManagerPub.GetRowSql (reads every column below by name)
CREATE TABLE m_hanyo_m (
  hanyo_code    varchar(50) NOT NULL,
  hanyo_key     numeric(10) NOT NULL,
  add_date_time varchar(19),
  upd_date_time varchar(19),
  key1_char varchar(100), key2_char varchar(100), key3_char varchar(100),
  key1_number numeric, key2_number numeric, key3_number numeric,
  naiyo1_char varchar(1000), naiyo2_char varchar(1000), naiyo3_char varchar(1000),
  naiyo4_char varchar(1000), naiyo5_char varchar(1000),
  naiyo1_number numeric, naiyo2_number numeric, naiyo3_number numeric,
  naiyo4_number numeric, naiyo5_number numeric,
  naiyo1_float numeric, naiyo2_float numeric, naiyo3_float numeric,
  naiyo4_float numeric, naiyo5_float numeric,
  naiyo1_kbn varchar(10), naiyo2_kbn varchar(10), naiyo3_kbn varchar(10),
  naiyo4_kbn varchar(10), naiyo5_kbn varchar(10),
  PRIMARY KEY (hanyo_code, hanyo_key)
);

-- history of m_hanyo_m: SqlExecuteUtility.GetLSql (every value but the numbers quoted),
-- OraEntityManagerPub.GetNextSequence (MAX(M_HANYO_M_UPD_SEQ)+1)
CREATE TABLE l_hanyo_m (
  m_hanyo_m_upd_seq numeric NOT NULL PRIMARY KEY,
  mst_upd_kbn       varchar(1),
  mst_data_stat_kbn varchar(1),
  add_date_time varchar(19),
  upd_date_time varchar(19),
  hanyo_code    varchar(50),
  hanyo_key     numeric(10),
  key1_char varchar(100), key2_char varchar(100), key3_char varchar(100),
  key1_number numeric, key2_number numeric, key3_number numeric,
  naiyo1_char varchar(1000), naiyo2_char varchar(1000), naiyo3_char varchar(1000),
  naiyo4_char varchar(1000), naiyo5_char varchar(1000),
  naiyo1_number numeric, naiyo2_number numeric, naiyo3_number numeric,
  naiyo4_number numeric, naiyo5_number numeric,
  naiyo1_float numeric, naiyo2_float numeric, naiyo3_float numeric,
  naiyo4_float numeric, naiyo5_float numeric,
  naiyo1_kbn varchar(10), naiyo2_kbn varchar(10), naiyo3_kbn varchar(10),
  naiyo4_kbn varchar(10), naiyo5_kbn varchar(10)
);

-- label issue log: GetHakoDate (order by okurijo_hako_date desc, okurijo_hako_time desc);
-- the date must be text DateTime.Parse accepts
CREATE TABLE l_okurijo_hako (
  okurijo_hako_date varchar(10),
  okurijo_hako_time varchar(8)
);

-- shipping instructions: SqlCheckUtility.GetSqlStatisticsByTimeKbn
CREATE TABLE t_syuka_siji (
  torikomi_date        varchar(10),
  okurijo_syubetu      varchar(2),
  nohin_sitei_time_kbn varchar(4),
  takuhai_denpyo_maisu numeric,
  syuka_siji_muko_flag varchar(1)
);

-- export-only tables (GetInfoUtility.getInfoDatacopy: psql \copy <t> to file / SELECT * FROM <t>).
-- The callers name no column of them; they only have to exist.
CREATE TABLE m_kyoten ();
CREATE TABLE m_okurijo_waku_h ();
CREATE TABLE m_okurijo_waku_m ();
CREATE TABLE m_torikomi_henkan ();
CREATE TABLE l_syuka_siji_imp ();
CREATE TABLE l_okurijo_hako_m ();
CREATE TABLE l_syuka_yotei_strk ();
CREATE TABLE t_okurijo_hako ();

-- seed --------------------------------------------------------------------------------------
-- CheckSqlBefore/CheckSqlAfter need SERVICE_LEVEL rows; key2_char 'A' rows survive the replace.
INSERT INTO m_hanyo_h (hanyo_code, add_date_time, upd_date_time, hanyo_name)
VALUES ('SERVICE_LEVEL', '2020/01/01 00:00:00', '2020/01/01 00:00:00', 'サービスレベル');
INSERT INTO m_hanyo_m (hanyo_code, hanyo_key, add_date_time, upd_date_time,
                       key1_char, key2_char, key1_number, naiyo1_char, naiyo1_kbn)
VALUES ('SERVICE_LEVEL', 1, '2020/01/01 00:00:00', '2020/01/01 00:00:00', '0', NULL, 0, '指定なし', '0'),
       ('SERVICE_LEVEL', 2, '2020/01/01 00:00:00', '2020/01/01 00:00:00', '1', NULL, 1, '午前中',   '1'),
       ('SERVICE_LEVEL', 3, '2020/01/01 00:00:00', '2020/01/01 00:00:00', '9', 'A',  9, '固定行',   '9');
-- CheckLastHakoDate: a label issued today, so the "not used for a month" question stays away.
INSERT INTO l_okurijo_hako (okurijo_hako_date, okurijo_hako_time)
VALUES (to_char(now(), 'YYYY/MM/DD'), to_char(now(), 'HH24:MI:SS'));
-- statistics_by_time_kbn.csv: the muko_flag '1' row is left out by the query.
INSERT INTO t_syuka_siji (torikomi_date, okurijo_syubetu, nohin_sitei_time_kbn,
                          takuhai_denpyo_maisu, syuka_siji_muko_flag)
VALUES ('2024/05/01', '0', '01', 2, '0'),
       ('2024/05/20', '0', '01', 3, '0'),
       ('2024/06/03', '1', '14', 1, '0'),
       ('2024/06/04', '1', '14', 5, '1');
