-- velvoTor's databases: the main one (velvo in App.config) and the templates jinryo and hjinryo
-- from which each business's month tables (jr202401, ...) and history tables are made.
CREATE DATABASE IF NOT EXISTS velvo;
CREATE DATABASE IF NOT EXISTS jinryo;
CREATE DATABASE IF NOT EXISTS hjinryo;

CREATE TABLE IF NOT EXISTS velvo.doctor (
  doctor_saup VARCHAR(10) NOT NULL,
  doctor_kwamok VARCHAR(2) NOT NULL DEFAULT ''
);

CREATE TABLE IF NOT EXISTS velvo.ksetup (
  ks_saup VARCHAR(10) NOT NULL PRIMARY KEY,
  ks_setup11 VARCHAR(1) NOT NULL DEFAULT ''
);

CREATE TABLE IF NOT EXISTS velvo.history (
  dd_saup VARCHAR(10) NOT NULL, dd_weibgu VARCHAR(1) NOT NULL, dd_chart VARCHAR(8) NOT NULL,
  dd_yuhyung VARCHAR(2) NOT NULL, dd_jinchal VARCHAR(2) NOT NULL, dd_ymd VARCHAR(8) NOT NULL,
  dd_dup INT NOT NULL, dd_chojae VARCHAR(1), dd_gubun VARCHAR(1), dd_code VARCHAR(20),
  dd_myung VARCHAR(255), dd_ilto VARCHAR(20), dd_haesu VARCHAR(20), dd_chongto VARCHAR(20),
  dd_yongbup VARCHAR(255), dd_gupyeo VARCHAR(255), dd_yewe VARCHAR(20), dd_gyobu VARCHAR(255),
  dd_username VARCHAR(50), dd_chamgo VARCHAR(255), dd_hcode VARCHAR(20), dd_mcode VARCHAR(20),
  dd_seq DOUBLE, dd_mcseq INT, dd_etc1 VARCHAR(255), dd_etc2 VARCHAR(255), dd_etc3 VARCHAR(255),
  dd_etc4 VARCHAR(255),
  UNIQUE KEY dd_key (dd_saup, dd_weibgu, dd_chart, dd_yuhyung, dd_jinchal, dd_ymd, dd_dup)
);

CREATE TABLE IF NOT EXISTS velvo.hhistory LIKE velvo.history;
ALTER TABLE velvo.hhistory ADD COLUMN IF NOT EXISTS (
  dd_basis VARCHAR(1), dd_secode VARCHAR(8), dd_chim VARCHAR(1),
  dd_hyul1 VARCHAR(9), dd_hyul2 VARCHAR(9), dd_hyul3 VARCHAR(9));

CREATE TABLE IF NOT EXISTS velvo.sk (
  sk_code VARCHAR(20) NOT NULL, sk_kormyung VARCHAR(255), sk_ymd VARCHAR(8) NOT NULL
);
CREATE TABLE IF NOT EXISTS velvo.hsk LIKE velvo.sk;

CREATE TABLE IF NOT EXISTS jinryo.jr (
  jr_auto INT AUTO_INCREMENT PRIMARY KEY,
  jr_saup VARCHAR(10), jr_weibgu VARCHAR(1), jr_chart VARCHAR(8), jr_yuhyung VARCHAR(2),
  jr_jinchal VARCHAR(2), jr_ymd VARCHAR(8), jr_chojae VARCHAR(1), jr_username VARCHAR(50),
  jr_dd VARCHAR(4), jr_dc VARCHAR(1) NOT NULL DEFAULT '', jr_pulv VARCHAR(1) NOT NULL DEFAULT ''
);

CREATE TABLE IF NOT EXISTS jinryo.jy (
  jy_auto INT AUTO_INCREMENT PRIMARY KEY, jy_jrauto INT NOT NULL,
  jy_saup VARCHAR(10), jy_weibgu VARCHAR(1), jy_chart VARCHAR(8), jy_yuhyung VARCHAR(2),
  jy_jinchal VARCHAR(2), jy_ymd VARCHAR(8), jy_dup INT NOT NULL DEFAULT 0,
  jy_dc VARCHAR(1) NOT NULL DEFAULT '', jy_yscode VARCHAR(20), jy_myung VARCHAR(255),
  jy_ilto DOUBLE NOT NULL DEFAULT 0, jy_haesu INT NOT NULL DEFAULT 0, jy_chongto INT NOT NULL DEFAULT 0,
  jy_yongbup VARCHAR(255), jy_gu VARCHAR(1), jy_wecode VARCHAR(1), jy_gyobu INT NOT NULL DEFAULT 0,
  jy_username VARCHAR(50), jy_chamgo VARCHAR(255), jy_hcode VARCHAR(20), jy_mcode VARCHAR(20),
  jy_milto DOUBLE NOT NULL DEFAULT 0, jy_mcauto INT NOT NULL DEFAULT 0, jy_jgubun VARCHAR(1),
  jy_etc25 VARCHAR(255), jy_notpulv VARCHAR(1) NOT NULL DEFAULT ''
);

CREATE TABLE IF NOT EXISTS jinryo.jc (
  jc_saup VARCHAR(10), jc_weibgu VARCHAR(1), jc_chart VARCHAR(8), jc_yuhyung VARCHAR(2),
  jc_jinchal VARCHAR(2), jc_ymd VARCHAR(8), jc_dup INT NOT NULL DEFAULT 0, jc_chgubun VARCHAR(1),
  jc_spcode VARCHAR(20), jc_chamgo VARCHAR(255), jc_username VARCHAR(50)
);

CREATE TABLE IF NOT EXISTS jinryo.js (
  js_saup VARCHAR(10), js_weibgu VARCHAR(1), js_chart VARCHAR(8), js_yuhyung VARCHAR(2),
  js_jinchal VARCHAR(2), js_ymd VARCHAR(8), js_dup INT NOT NULL DEFAULT 0, js_skcode VARCHAR(20),
  js_etc4 VARCHAR(255), js_specialCode VARCHAR(20), js_part VARCHAR(20), js_username VARCHAR(50),
  js_kwamok VARCHAR(2), js_result VARCHAR(255), js_sanghae VARCHAR(255)
);

CREATE TABLE IF NOT EXISTS jinryo.jn (jn_auto INT AUTO_INCREMENT PRIMARY KEY);
CREATE TABLE IF NOT EXISTS jinryo.kb (kb_auto INT AUTO_INCREMENT PRIMARY KEY);

CREATE TABLE IF NOT EXISTS hjinryo.jr LIKE jinryo.jr;
CREATE TABLE IF NOT EXISTS hjinryo.jy LIKE jinryo.jy;
ALTER TABLE hjinryo.jy ADD COLUMN IF NOT EXISTS (
  jy_basis VARCHAR(1), jy_secode VARCHAR(8), jy_chim VARCHAR(1),
  jy_hyul1 VARCHAR(9), jy_hyul2 VARCHAR(9), jy_hyul3 VARCHAR(9));
CREATE TABLE IF NOT EXISTS hjinryo.jc LIKE jinryo.jc;
CREATE TABLE IF NOT EXISTS hjinryo.js LIKE jinryo.js;
CREATE TABLE IF NOT EXISTS hjinryo.jn LIKE jinryo.jn;
CREATE TABLE IF NOT EXISTS hjinryo.kb LIKE jinryo.kb;
