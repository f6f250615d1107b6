-- Schema oppp_db57 for the 21-files checker (MariaDB/MySQL). Re-runnable: every table is
-- created only if missing and the one setup row is inserted only if missing.
-- Text is Thai in tis620; text columns are NOT NULL DEFAULT '' and dates are kept as the
-- strings the files and the program give.

CREATE DATABASE IF NOT EXISTS oppp_db57 DEFAULT CHARACTER SET tis620;
USE oppp_db57;

-- The health unit this copy runs for. frmMain opens frmSetup while hmain is '999999999';
-- frmSetup updates the row with id 1.
CREATE TABLE IF NOT EXISTS setup (
  id INT NOT NULL PRIMARY KEY,
  hmain varchar(20) NOT NULL DEFAULT '',
  hname varchar(255) NOT NULL DEFAULT '',
  province_id varchar(20) NOT NULL DEFAULT '',
  province_name varchar(100) NOT NULL DEFAULT '',
  nhso_zone varchar(20) NOT NULL DEFAULT ''
) DEFAULT CHARSET=tis620;
INSERT IGNORE INTO setup (id, hmain) VALUES (1, '999999999');

-- Reference tables, shipped empty.
CREATE TABLE IF NOT EXISTS hospital (
  hmain varchar(20) NOT NULL DEFAULT '',
  hname varchar(255) NOT NULL DEFAULT '',
  province_id varchar(20) NOT NULL DEFAULT '',
  PRIMARY KEY (hmain)
) DEFAULT CHARSET=tis620;
CREATE TABLE IF NOT EXISTS province (
  province_id varchar(20) NOT NULL DEFAULT '',
  province_name varchar(100) NOT NULL DEFAULT '',
  nhso_zone varchar(20) NOT NULL DEFAULT '',
  PRIMARY KEY (province_id)
) DEFAULT CHARSET=tis620;
CREATE TABLE IF NOT EXISTS drug24 (
  didstd varchar(30) NOT NULL DEFAULT '',
  drugname varchar(255) NOT NULL DEFAULT '',
  PRIMARY KEY (didstd)
) DEFAULT CHARSET=tis620;
CREATE TABLE IF NOT EXISTS error_code (
  err_code varchar(50) NOT NULL DEFAULT '',
  err_detail varchar(1000) NOT NULL DEFAULT '',
  err_solve varchar(1000) NOT NULL DEFAULT '',
  PRIMARY KEY (err_code)
) DEFAULT CHARSET=tis620;
CREATE TABLE IF NOT EXISTS clinic (
  clinic_id varchar(20) NOT NULL DEFAULT '',
  clinic_detail varchar(255) NOT NULL DEFAULT '',
  PRIMARY KEY (clinic_id)
) DEFAULT CHARSET=tis620;
CREATE TABLE IF NOT EXISTS icd10 (
  code varchar(20) NOT NULL DEFAULT '',
  desc_r varchar(255) NOT NULL DEFAULT '',
  PRIMARY KEY (code)
) DEFAULT CHARSET=tis620;
CREATE TABLE IF NOT EXISTS icd9 (
  code varchar(20) NOT NULL DEFAULT '',
  desc_r varchar(255) NOT NULL DEFAULT '',
  validcode varchar(20) NOT NULL DEFAULT '',
  PRIMARY KEY (code)
) DEFAULT CHARSET=tis620;
CREATE TABLE IF NOT EXISTS vaccine (
  vcctype varchar(20) NOT NULL DEFAULT '',
  vccname_th varchar(255) NOT NULL DEFAULT '',
  vccname_en varchar(255) NOT NULL DEFAULT '',
  PRIMARY KEY (vcctype)
) DEFAULT CHARSET=tis620;
CREATE TABLE IF NOT EXISTS education (
  educate_id varchar(20) NOT NULL DEFAULT '',
  educate_name varchar(255) NOT NULL DEFAULT '',
  PRIMARY KEY (educate_id)
) DEFAULT CHARSET=tis620;
CREATE TABLE IF NOT EXISTS nation (
  nation_id varchar(20) NOT NULL DEFAULT '',
  nation_name varchar(255) NOT NULL DEFAULT '',
  PRIMARY KEY (nation_id)
) DEFAULT CHARSET=tis620;
CREATE TABLE IF NOT EXISTS religion (
  religion_id varchar(20) NOT NULL DEFAULT '',
  religion_name varchar(255) NOT NULL DEFAULT '',
  PRIMARY KEY (religion_id)
) DEFAULT CHARSET=tis620;
CREATE TABLE IF NOT EXISTS occupation (
  occupa_id varchar(20) NOT NULL DEFAULT '',
  occupa_name varchar(255) NOT NULL DEFAULT '',
  PRIMARY KEY (occupa_id)
) DEFAULT CHARSET=tis620;
CREATE TABLE IF NOT EXISTS chronic_diag (
  code varchar(20) NOT NULL DEFAULT '',
  desc_r varchar(255) NOT NULL DEFAULT '',
  PRIMARY KEY (code)
) DEFAULT CHARSET=tis620;
CREATE TABLE IF NOT EXISTS surveil_diag (
  code varchar(20) NOT NULL DEFAULT '',
  name_eng varchar(255) NOT NULL DEFAULT '',
  PRIMARY KEY (code)
) DEFAULT CHARSET=tis620;
CREATE TABLE IF NOT EXISTS dental_diag (
  code varchar(20) NOT NULL DEFAULT '',
  desc_dent varchar(255) NOT NULL DEFAULT '',
  PRIMARY KEY (code)
) DEFAULT CHARSET=tis620;

-- Imported archives (file_import) and archives stored into the all_* tables (file_rec).
-- date_create holds the date text the program writes.
CREATE TABLE IF NOT EXISTS file_import (
  file_name varchar(50) NOT NULL DEFAULT '',
  date_create varchar(50) NOT NULL DEFAULT '',
  PRIMARY KEY (file_name)
) DEFAULT CHARSET=tis620;
CREATE TABLE IF NOT EXISTS file_rec (
  file_name varchar(50) NOT NULL DEFAULT '',
  date_create varchar(50) NOT NULL DEFAULT '',
  PRIMARY KEY (file_name)
) DEFAULT CHARSET=tis620;

-- Per record type: <type>tmp holds the archive's rows as read (header fields lowercased,
-- PERSON's NAME as fname), error_<type> the errors found per tmp row, all_<type> the rows
-- stored by frmAnalysis (id is left NULL there).

-- PERSON.TXT
CREATE TABLE IF NOT EXISTS persontmp (
  pcucode varchar(100) NOT NULL DEFAULT '',
  cid varchar(100) NOT NULL DEFAULT '',
  pid varchar(100) NOT NULL DEFAULT '',
  hid varchar(100) NOT NULL DEFAULT '',
  prename varchar(100) NOT NULL DEFAULT '',
  fname varchar(100) NOT NULL DEFAULT '',
  lname varchar(100) NOT NULL DEFAULT '',
  hn varchar(100) NOT NULL DEFAULT '',
  sex varchar(100) NOT NULL DEFAULT '',
  birth varchar(100) NOT NULL DEFAULT '',
  house varchar(100) NOT NULL DEFAULT '',
  village varchar(100) NOT NULL DEFAULT '',
  tambon varchar(100) NOT NULL DEFAULT '',
  ampur varchar(100) NOT NULL DEFAULT '',
  changwat varchar(100) NOT NULL DEFAULT '',
  mstatus varchar(100) NOT NULL DEFAULT '',
  occupa varchar(100) NOT NULL DEFAULT '',
  race varchar(100) NOT NULL DEFAULT '',
  nation varchar(100) NOT NULL DEFAULT '',
  religion varchar(100) NOT NULL DEFAULT '',
  educate varchar(100) NOT NULL DEFAULT '',
  fstatus varchar(100) NOT NULL DEFAULT '',
  father varchar(100) NOT NULL DEFAULT '',
  mother varchar(100) NOT NULL DEFAULT '',
  couple varchar(100) NOT NULL DEFAULT '',
  movein varchar(100) NOT NULL DEFAULT '',
  dischar varchar(100) NOT NULL DEFAULT '',
  ddisch varchar(100) NOT NULL DEFAULT '',
  bgroup varchar(100) NOT NULL DEFAULT '',
  labor varchar(100) NOT NULL DEFAULT '',
  vhid varchar(100) NOT NULL DEFAULT '',
  typearea varchar(100) NOT NULL DEFAULT '',
  d_update varchar(100) NOT NULL DEFAULT '',
  id INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  filename varchar(50) NOT NULL DEFAULT '',
  KEY filename (filename)
) DEFAULT CHARSET=tis620;
CREATE TABLE IF NOT EXISTS error_person (
  filename varchar(50) NOT NULL DEFAULT '',
  id INT NOT NULL,
  err_code varchar(50) NOT NULL DEFAULT '',
  KEY filename_id (filename, id)
) DEFAULT CHARSET=tis620;
CREATE TABLE IF NOT EXISTS all_person (
  pcucode varchar(100) NOT NULL DEFAULT '',
  cid varchar(100) NOT NULL DEFAULT '',
  pid varchar(100) NOT NULL DEFAULT '',
  hid varchar(100) NOT NULL DEFAULT '',
  prename varchar(100) NOT NULL DEFAULT '',
  fname varchar(100) NOT NULL DEFAULT '',
  lname varchar(100) NOT NULL DEFAULT '',
  hn varchar(100) NOT NULL DEFAULT '',
  sex varchar(100) NOT NULL DEFAULT '',
  birth varchar(100) NOT NULL DEFAULT '',
  house varchar(100) NOT NULL DEFAULT '',
  village varchar(100) NOT NULL DEFAULT '',
  tambon varchar(100) NOT NULL DEFAULT '',
  ampur varchar(100) NOT NULL DEFAULT '',
  changwat varchar(100) NOT NULL DEFAULT '',
  mstatus varchar(100) NOT NULL DEFAULT '',
  occupa varchar(100) NOT NULL DEFAULT '',
  race varchar(100) NOT NULL DEFAULT '',
  nation varchar(100) NOT NULL DEFAULT '',
  religion varchar(100) NOT NULL DEFAULT '',
  educate varchar(100) NOT NULL DEFAULT '',
  fstatus varchar(100) NOT NULL DEFAULT '',
  father varchar(100) NOT NULL DEFAULT '',
  mother varchar(100) NOT NULL DEFAULT '',
  couple varchar(100) NOT NULL DEFAULT '',
  movein varchar(100) NOT NULL DEFAULT '',
  dischar varchar(100) NOT NULL DEFAULT '',
  ddisch varchar(100) NOT NULL DEFAULT '',
  bgroup varchar(100) NOT NULL DEFAULT '',
  labor varchar(100) NOT NULL DEFAULT '',
  vhid varchar(100) NOT NULL DEFAULT '',
  typearea varchar(100) NOT NULL DEFAULT '',
  d_update varchar(100) NOT NULL DEFAULT '',
  id INT NULL,
  filename varchar(50) NOT NULL DEFAULT '',
  KEY filename (filename)
) DEFAULT CHARSET=tis620;

-- SERVICE.TXT
CREATE TABLE IF NOT EXISTS servicetmp (
  pcucode varchar(100) NOT NULL DEFAULT '',
  pid varchar(100) NOT NULL DEFAULT '',
  seq varchar(100) NOT NULL DEFAULT '',
  date_serv varchar(100) NOT NULL DEFAULT '',
  locate varchar(100) NOT NULL DEFAULT '',
  pttype varchar(100) NOT NULL DEFAULT '',
  intime varchar(100) NOT NULL DEFAULT '',
  price varchar(100) NOT NULL DEFAULT '',
  instype varchar(100) NOT NULL DEFAULT '',
  insid varchar(100) NOT NULL DEFAULT '',
  main varchar(100) NOT NULL DEFAULT '',
  pay varchar(100) NOT NULL DEFAULT '',
  referin varchar(100) NOT NULL DEFAULT '',
  refinhos varchar(100) NOT NULL DEFAULT '',
  referout varchar(100) NOT NULL DEFAULT '',
  refouhos varchar(100) NOT NULL DEFAULT '',
  d_update varchar(100) NOT NULL DEFAULT '',
  clinic varchar(100) NOT NULL DEFAULT '',
  service_type varchar(100) NOT NULL DEFAULT '',
  cost varchar(100) NOT NULL DEFAULT '',
  cid varchar(100) NOT NULL DEFAULT '',
  id INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  filename varchar(50) NOT NULL DEFAULT '',
  KEY filename (filename)
) DEFAULT CHARSET=tis620;
CREATE TABLE IF NOT EXISTS error_service (
  filename varchar(50) NOT NULL DEFAULT '',
  id INT NOT NULL,
  err_code varchar(50) NOT NULL DEFAULT '',
  KEY filename_id (filename, id)
) DEFAULT CHARSET=tis620;
CREATE TABLE IF NOT EXISTS all_service (
  pcucode varchar(100) NOT NULL DEFAULT '',
  pid varchar(100) NOT NULL DEFAULT '',
  seq varchar(100) NOT NULL DEFAULT '',
  date_serv varchar(100) NOT NULL DEFAULT '',
  locate varchar(100) NOT NULL DEFAULT '',
  pttype varchar(100) NOT NULL DEFAULT '',
  intime varchar(100) NOT NULL DEFAULT '',
  price varchar(100) NOT NULL DEFAULT '',
  instype varchar(100) NOT NULL DEFAULT '',
  insid varchar(100) NOT NULL DEFAULT '',
  main varchar(100) NOT NULL DEFAULT '',
  pay varchar(100) NOT NULL DEFAULT '',
  referin varchar(100) NOT NULL DEFAULT '',
  refinhos varchar(100) NOT NULL DEFAULT '',
  referout varchar(100) NOT NULL DEFAULT '',
  refouhos varchar(100) NOT NULL DEFAULT '',
  d_update varchar(100) NOT NULL DEFAULT '',
  clinic varchar(100) NOT NULL DEFAULT '',
  service_type varchar(100) NOT NULL DEFAULT '',
  cost varchar(100) NOT NULL DEFAULT '',
  cid varchar(100) NOT NULL DEFAULT '',
  id INT NULL,
  filename varchar(50) NOT NULL DEFAULT '',
  KEY filename (filename)
) DEFAULT CHARSET=tis620;

-- DIAG.TXT
CREATE TABLE IF NOT EXISTS diagtmp (
  pcucode varchar(100) NOT NULL DEFAULT '',
  pid varchar(100) NOT NULL DEFAULT '',
  seq varchar(100) NOT NULL DEFAULT '',
  date_serv varchar(100) NOT NULL DEFAULT '',
  diagtype varchar(100) NOT NULL DEFAULT '',
  diagcode varchar(100) NOT NULL DEFAULT '',
  d_update varchar(100) NOT NULL DEFAULT '',
  clinic varchar(100) NOT NULL DEFAULT '',
  cid varchar(100) NOT NULL DEFAULT '',
  id INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  filename varchar(50) NOT NULL DEFAULT '',
  KEY filename (filename)
) DEFAULT CHARSET=tis620;
CREATE TABLE IF NOT EXISTS error_diag (
  filename varchar(50) NOT NULL DEFAULT '',
  id INT NOT NULL,
  err_code varchar(50) NOT NULL DEFAULT '',
  KEY filename_id (filename, id)
) DEFAULT CHARSET=tis620;
CREATE TABLE IF NOT EXISTS all_diag (
  pcucode varchar(100) NOT NULL DEFAULT '',
  pid varchar(100) NOT NULL DEFAULT '',
  seq varchar(100) NOT NULL DEFAULT '',
  date_serv varchar(100) NOT NULL DEFAULT '',
  diagtype varchar(100) NOT NULL DEFAULT '',
  diagcode varchar(100) NOT NULL DEFAULT '',
  d_update varchar(100) NOT NULL DEFAULT '',
  clinic varchar(100) NOT NULL DEFAULT '',
  cid varchar(100) NOT NULL DEFAULT '',
  id INT NULL,
  filename varchar(50) NOT NULL DEFAULT '',
  KEY filename (filename)
) DEFAULT CHARSET=tis620;

-- DRUG.TXT
CREATE TABLE IF NOT EXISTS drugtmp (
  pcucode varchar(100) NOT NULL DEFAULT '',
  pid varchar(100) NOT NULL DEFAULT '',
  seq varchar(100) NOT NULL DEFAULT '',
  date_serv varchar(100) NOT NULL DEFAULT '',
  did varchar(100) NOT NULL DEFAULT '',
  amount varchar(100) NOT NULL DEFAULT '',
  drugpric varchar(100) NOT NULL DEFAULT '',
  drugcost varchar(100) NOT NULL DEFAULT '',
  dname varchar(255) NOT NULL DEFAULT '',
  didstd varchar(100) NOT NULL DEFAULT '',
  unit varchar(100) NOT NULL DEFAULT '',
  unit_packing varchar(100) NOT NULL DEFAULT '',
  d_update varchar(100) NOT NULL DEFAULT '',
  clinic varchar(100) NOT NULL DEFAULT '',
  cid varchar(100) NOT NULL DEFAULT '',
  id INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  filename varchar(50) NOT NULL DEFAULT '',
  KEY filename (filename)
) DEFAULT CHARSET=tis620;
CREATE TABLE IF NOT EXISTS error_drug (
  filename varchar(50) NOT NULL DEFAULT '',
  id INT NOT NULL,
  err_code varchar(50) NOT NULL DEFAULT '',
  KEY filename_id (filename, id)
) DEFAULT CHARSET=tis620;
CREATE TABLE IF NOT EXISTS all_drug (
  pcucode varchar(100) NOT NULL DEFAULT '',
  pid varchar(100) NOT NULL DEFAULT '',
  seq varchar(100) NOT NULL DEFAULT '',
  date_serv varchar(100) NOT NULL DEFAULT '',
  did varchar(100) NOT NULL DEFAULT '',
  amount varchar(100) NOT NULL DEFAULT '',
  drugpric varchar(100) NOT NULL DEFAULT '',
  drugcost varchar(100) NOT NULL DEFAULT '',
  dname varchar(255) NOT NULL DEFAULT '',
  didstd varchar(100) NOT NULL DEFAULT '',
  unit varchar(100) NOT NULL DEFAULT '',
  unit_packing varchar(100) NOT NULL DEFAULT '',
  d_update varchar(100) NOT NULL DEFAULT '',
  clinic varchar(100) NOT NULL DEFAULT '',
  cid varchar(100) NOT NULL DEFAULT '',
  id INT NULL,
  filename varchar(50) NOT NULL DEFAULT '',
  KEY filename (filename)
) DEFAULT CHARSET=tis620;

-- PROCED.TXT
CREATE TABLE IF NOT EXISTS procedtmp (
  pcucode varchar(100) NOT NULL DEFAULT '',
  pid varchar(100) NOT NULL DEFAULT '',
  seq varchar(100) NOT NULL DEFAULT '',
  date_serv varchar(100) NOT NULL DEFAULT '',
  proced varchar(100) NOT NULL DEFAULT '',
  servpric varchar(100) NOT NULL DEFAULT '',
  d_update varchar(100) NOT NULL DEFAULT '',
  clinic varchar(100) NOT NULL DEFAULT '',
  serv_per varchar(100) NOT NULL DEFAULT '',
  cid varchar(100) NOT NULL DEFAULT '',
  id INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  filename varchar(50) NOT NULL DEFAULT '',
  KEY filename (filename)
) DEFAULT CHARSET=tis620;
CREATE TABLE IF NOT EXISTS error_proced (
  filename varchar(50) NOT NULL DEFAULT '',
  id INT NOT NULL,
  err_code varchar(50) NOT NULL DEFAULT '',
  KEY filename_id (filename, id)
) DEFAULT CHARSET=tis620;
CREATE TABLE IF NOT EXISTS all_proced (
  pcucode varchar(100) NOT NULL DEFAULT '',
  pid varchar(100) NOT NULL DEFAULT '',
  seq varchar(100) NOT NULL DEFAULT '',
  date_serv varchar(100) NOT NULL DEFAULT '',
  proced varchar(100) NOT NULL DEFAULT '',
  servpric varchar(100) NOT NULL DEFAULT '',
  d_update varchar(100) NOT NULL DEFAULT '',
  clinic varchar(100) NOT NULL DEFAULT '',
  serv_per varchar(100) NOT NULL DEFAULT '',
  cid varchar(100) NOT NULL DEFAULT '',
  id INT NULL,
  filename varchar(50) NOT NULL DEFAULT '',
  KEY filename (filename)
) DEFAULT CHARSET=tis620;

-- EPI.TXT
CREATE TABLE IF NOT EXISTS epitmp (
  pcucode varchar(100) NOT NULL DEFAULT '',
  pid varchar(100) NOT NULL DEFAULT '',
  seq varchar(100) NOT NULL DEFAULT '',
  date_serv varchar(100) NOT NULL DEFAULT '',
  vcctype varchar(100) NOT NULL DEFAULT '',
  vccplace varchar(100) NOT NULL DEFAULT '',
  d_update varchar(100) NOT NULL DEFAULT '',
  cid varchar(100) NOT NULL DEFAULT '',
  id INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  filename varchar(50) NOT NULL DEFAULT '',
  KEY filename (filename)
) DEFAULT CHARSET=tis620;
CREATE TABLE IF NOT EXISTS error_epi (
  filename varchar(50) NOT NULL DEFAULT '',
  id INT NOT NULL,
  err_code varchar(50) NOT NULL DEFAULT '',
  KEY filename_id (filename, id)
) DEFAULT CHARSET=tis620;
CREATE TABLE IF NOT EXISTS all_epi (
  pcucode varchar(100) NOT NULL DEFAULT '',
  pid varchar(100) NOT NULL DEFAULT '',
  seq varchar(100) NOT NULL DEFAULT '',
  date_serv varchar(100) NOT NULL DEFAULT '',
  vcctype varchar(100) NOT NULL DEFAULT '',
  vccplace varchar(100) NOT NULL DEFAULT '',
  d_update varchar(100) NOT NULL DEFAULT '',
  cid varchar(100) NOT NULL DEFAULT '',
  id INT NULL,
  filename varchar(50) NOT NULL DEFAULT '',
  KEY filename (filename)
) DEFAULT CHARSET=tis620;

-- FP.TXT
CREATE TABLE IF NOT EXISTS fptmp (
  pcucode varchar(100) NOT NULL DEFAULT '',
  pid varchar(100) NOT NULL DEFAULT '',
  seq varchar(100) NOT NULL DEFAULT '',
  date_serv varchar(100) NOT NULL DEFAULT '',
  fptype varchar(100) NOT NULL DEFAULT '',
  did varchar(100) NOT NULL DEFAULT '',
  amount varchar(100) NOT NULL DEFAULT '',
  fpplace varchar(100) NOT NULL DEFAULT '',
  d_update varchar(100) NOT NULL DEFAULT '',
  cid varchar(100) NOT NULL DEFAULT '',
  id INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  filename varchar(50) NOT NULL DEFAULT '',
  KEY filename (filename)
) DEFAULT CHARSET=tis620;
CREATE TABLE IF NOT EXISTS error_fp (
  filename varchar(50) NOT NULL DEFAULT '',
  id INT NOT NULL,
  err_code varchar(50) NOT NULL DEFAULT '',
  KEY filename_id (filename, id)
) DEFAULT CHARSET=tis620;
CREATE TABLE IF NOT EXISTS all_fp (
  pcucode varchar(100) NOT NULL DEFAULT '',
  pid varchar(100) NOT NULL DEFAULT '',
  seq varchar(100) NOT NULL DEFAULT '',
  date_serv varchar(100) NOT NULL DEFAULT '',
  fptype varchar(100) NOT NULL DEFAULT '',
  did varchar(100) NOT NULL DEFAULT '',
  amount varchar(100) NOT NULL DEFAULT '',
  fpplace varchar(100) NOT NULL DEFAULT '',
  d_update varchar(100) NOT NULL DEFAULT '',
  cid varchar(100) NOT NULL DEFAULT '',
  id INT NULL,
  filename varchar(50) NOT NULL DEFAULT '',
  KEY filename (filename)
) DEFAULT CHARSET=tis620;

-- ANC.TXT
CREATE TABLE IF NOT EXISTS anctmp (
  pcucode varchar(100) NOT NULL DEFAULT '',
  pid varchar(100) NOT NULL DEFAULT '',
  seq varchar(100) NOT NULL DEFAULT '',
  date_serv varchar(100) NOT NULL DEFAULT '',
  aplace varchar(100) NOT NULL DEFAULT '',
  gravida varchar(100) NOT NULL DEFAULT '',
  ancno varchar(100) NOT NULL DEFAULT '',
  ga varchar(100) NOT NULL DEFAULT '',
  ancres varchar(100) NOT NULL DEFAULT '',
  d_update varchar(100) NOT NULL DEFAULT '',
  cid varchar(100) NOT NULL DEFAULT '',
  id INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  filename varchar(50) NOT NULL DEFAULT '',
  KEY filename (filename)
) DEFAULT CHARSET=tis620;
CREATE TABLE IF NOT EXISTS error_anc (
  filename varchar(50) NOT NULL DEFAULT '',
  id INT NOT NULL,
  err_code varchar(50) NOT NULL DEFAULT '',
  KEY filename_id (filename, id)
) DEFAULT CHARSET=tis620;
CREATE TABLE IF NOT EXISTS all_anc (
  pcucode varchar(100) NOT NULL DEFAULT '',
  pid varchar(100) NOT NULL DEFAULT '',
  seq varchar(100) NOT NULL DEFAULT '',
  date_serv varchar(100) NOT NULL DEFAULT '',
  aplace varchar(100) NOT NULL DEFAULT '',
  gravida varchar(100) NOT NULL DEFAULT '',
  ancno varchar(100) NOT NULL DEFAULT '',
  ga varchar(100) NOT NULL DEFAULT '',
  ancres varchar(100) NOT NULL DEFAULT '',
  d_update varchar(100) NOT NULL DEFAULT '',
  cid varchar(100) NOT NULL DEFAULT '',
  id INT NULL,
  filename varchar(50) NOT NULL DEFAULT '',
  KEY filename (filename)
) DEFAULT CHARSET=tis620;

-- MCH.TXT
CREATE TABLE IF NOT EXISTS mchtmp (
  pcucode varchar(100) NOT NULL DEFAULT '',
  pid varchar(100) NOT NULL DEFAULT '',
  gravida varchar(100) NOT NULL DEFAULT '',
  lmp varchar(100) NOT NULL DEFAULT '',
  edc varchar(100) NOT NULL DEFAULT '',
  vdrl_rs varchar(100) NOT NULL DEFAULT '',
  hb_rs varchar(100) NOT NULL DEFAULT '',
  hiv_rs varchar(100) NOT NULL DEFAULT '',
  datehct varchar(100) NOT NULL DEFAULT '',
  hct_rs varchar(100) NOT NULL DEFAULT '',
  thalass varchar(100) NOT NULL DEFAULT '',
  dental varchar(100) NOT NULL DEFAULT '',
  tcaries varchar(100) NOT NULL DEFAULT '',
  tartar varchar(100) NOT NULL DEFAULT '',
  guminf varchar(100) NOT NULL DEFAULT '',
  bdate varchar(100) NOT NULL DEFAULT '',
  bresult varchar(100) NOT NULL DEFAULT '',
  bplace varchar(100) NOT NULL DEFAULT '',
  bhosp varchar(100) NOT NULL DEFAULT '',
  btype varchar(100) NOT NULL DEFAULT '',
  bdoctor varchar(100) NOT NULL DEFAULT '',
  lborn varchar(100) NOT NULL DEFAULT '',
  sborn varchar(100) NOT NULL DEFAULT '',
  ppcare1 varchar(100) NOT NULL DEFAULT '',
  ppcare2 varchar(100) NOT NULL DEFAULT '',
  ppcare3 varchar(100) NOT NULL DEFAULT '',
  ppres varchar(100) NOT NULL DEFAULT '',
  d_update varchar(100) NOT NULL DEFAULT '',
  cid varchar(100) NOT NULL DEFAULT '',
  id INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  filename varchar(50) NOT NULL DEFAULT '',
  KEY filename (filename)
) DEFAULT CHARSET=tis620;
CREATE TABLE IF NOT EXISTS error_mch (
  filename varchar(50) NOT NULL DEFAULT '',
  id INT NOT NULL,
  err_code varchar(50) NOT NULL DEFAULT '',
  KEY filename_id (filename, id)
) DEFAULT CHARSET=tis620;
CREATE TABLE IF NOT EXISTS all_mch (
  pcucode varchar(100) NOT NULL DEFAULT '',
  pid varchar(100) NOT NULL DEFAULT '',
  gravida varchar(100) NOT NULL DEFAULT '',
  lmp varchar(100) NOT NULL DEFAULT '',
  edc varchar(100) NOT NULL DEFAULT '',
  vdrl_rs varchar(100) NOT NULL DEFAULT '',
  hb_rs varchar(100) NOT NULL DEFAULT '',
  hiv_rs varchar(100) NOT NULL DEFAULT '',
  datehct varchar(100) NOT NULL DEFAULT '',
  hct_rs varchar(100) NOT NULL DEFAULT '',
  thalass varchar(100) NOT NULL DEFAULT '',
  dental varchar(100) NOT NULL DEFAULT '',
  tcaries varchar(100) NOT NULL DEFAULT '',
  tartar varchar(100) NOT NULL DEFAULT '',
  guminf varchar(100) NOT NULL DEFAULT '',
  bdate varchar(100) NOT NULL DEFAULT '',
  bresult varchar(100) NOT NULL DEFAULT '',
  bplace varchar(100) NOT NULL DEFAULT '',
  bhosp varchar(100) NOT NULL DEFAULT '',
  btype varchar(100) NOT NULL DEFAULT '',
  bdoctor varchar(100) NOT NULL DEFAULT '',
  lborn varchar(100) NOT NULL DEFAULT '',
  sborn varchar(100) NOT NULL DEFAULT '',
  ppcare1 varchar(100) NOT NULL DEFAULT '',
  ppcare2 varchar(100) NOT NULL DEFAULT '',
  ppcare3 varchar(100) NOT NULL DEFAULT '',
  ppres varchar(100) NOT NULL DEFAULT '',
  d_update varchar(100) NOT NULL DEFAULT '',
  cid varchar(100) NOT NULL DEFAULT '',
  id INT NULL,
  filename varchar(50) NOT NULL DEFAULT '',
  KEY filename (filename)
) DEFAULT CHARSET=tis620;

-- PP.TXT
CREATE TABLE IF NOT EXISTS pptmp (
  pcucode varchar(100) NOT NULL DEFAULT '',
  pid varchar(100) NOT NULL DEFAULT '',
  mpid varchar(100) NOT NULL DEFAULT '',
  gravida varchar(100) NOT NULL DEFAULT '',
  bdate varchar(100) NOT NULL DEFAULT '',
  bplace varchar(100) NOT NULL DEFAULT '',
  bhosp varchar(100) NOT NULL DEFAULT '',
  btype varchar(100) NOT NULL DEFAULT '',
  bdoctor varchar(100) NOT NULL DEFAULT '',
  bweight varchar(100) NOT NULL DEFAULT '',
  asphyxia varchar(100) NOT NULL DEFAULT '',
  vitk varchar(100) NOT NULL DEFAULT '',
  bcare1 varchar(100) NOT NULL DEFAULT '',
  bcare2 varchar(100) NOT NULL DEFAULT '',
  bcare3 varchar(100) NOT NULL DEFAULT '',
  bcres varchar(100) NOT NULL DEFAULT '',
  d_update varchar(100) NOT NULL DEFAULT '',
  cid varchar(100) NOT NULL DEFAULT '',
  id INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  filename varchar(50) NOT NULL DEFAULT '',
  KEY filename (filename)
) DEFAULT CHARSET=tis620;
CREATE TABLE IF NOT EXISTS error_pp (
  filename varchar(50) NOT NULL DEFAULT '',
  id INT NOT NULL,
  err_code varchar(50) NOT NULL DEFAULT '',
  KEY filename_id (filename, id)
) DEFAULT CHARSET=tis620;
CREATE TABLE IF NOT EXISTS all_pp (
  pcucode varchar(100) NOT NULL DEFAULT '',
  pid varchar(100) NOT NULL DEFAULT '',
  mpid varchar(100) NOT NULL DEFAULT '',
  gravida varchar(100) NOT NULL DEFAULT '',
  bdate varchar(100) NOT NULL DEFAULT '',
  bplace varchar(100) NOT NULL DEFAULT '',
  bhosp varchar(100) NOT NULL DEFAULT '',
  btype varchar(100) NOT NULL DEFAULT '',
  bdoctor varchar(100) NOT NULL DEFAULT '',
  bweight varchar(100) NOT NULL DEFAULT '',
  asphyxia varchar(100) NOT NULL DEFAULT '',
  vitk varchar(100) NOT NULL DEFAULT '',
  bcare1 varchar(100) NOT NULL DEFAULT '',
  bcare2 varchar(100) NOT NULL DEFAULT '',
  bcare3 varchar(100) NOT NULL DEFAULT '',
  bcres varchar(100) NOT NULL DEFAULT '',
  d_update varchar(100) NOT NULL DEFAULT '',
  cid varchar(100) NOT NULL DEFAULT '',
  id INT NULL,
  filename varchar(50) NOT NULL DEFAULT '',
  KEY filename (filename)
) DEFAULT CHARSET=tis620;

-- CHRONIC.TXT
CREATE TABLE IF NOT EXISTS chronictmp (
  pcucode varchar(100) NOT NULL DEFAULT '',
  cid varchar(100) NOT NULL DEFAULT '',
  pid varchar(100) NOT NULL DEFAULT '',
  datedx varchar(100) NOT NULL DEFAULT '',
  chronic varchar(100) NOT NULL DEFAULT '',
  datedis varchar(100) NOT NULL DEFAULT '',
  typedis varchar(100) NOT NULL DEFAULT '',
  d_update varchar(100) NOT NULL DEFAULT '',
  id INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  filename varchar(50) NOT NULL DEFAULT '',
  KEY filename (filename)
) DEFAULT CHARSET=tis620;
CREATE TABLE IF NOT EXISTS error_chronic (
  filename varchar(50) NOT NULL DEFAULT '',
  id INT NOT NULL,
  err_code varchar(50) NOT NULL DEFAULT '',
  KEY filename_id (filename, id)
) DEFAULT CHARSET=tis620;
CREATE TABLE IF NOT EXISTS all_chronic (
  pcucode varchar(100) NOT NULL DEFAULT '',
  cid varchar(100) NOT NULL DEFAULT '',
  pid varchar(100) NOT NULL DEFAULT '',
  datedx varchar(100) NOT NULL DEFAULT '',
  chronic varchar(100) NOT NULL DEFAULT '',
  datedis varchar(100) NOT NULL DEFAULT '',
  typedis varchar(100) NOT NULL DEFAULT '',
  d_update varchar(100) NOT NULL DEFAULT '',
  id INT NULL,
  filename varchar(50) NOT NULL DEFAULT '',
  KEY filename (filename)
) DEFAULT CHARSET=tis620;

-- SURVEIL.TXT
CREATE TABLE IF NOT EXISTS surveiltmp (
  pcucode varchar(100) NOT NULL DEFAULT '',
  cid varchar(100) NOT NULL DEFAULT '',
  pid varchar(100) NOT NULL DEFAULT '',
  seq varchar(100) NOT NULL DEFAULT '',
  date_serv varchar(100) NOT NULL DEFAULT '',
  diagcode varchar(100) NOT NULL DEFAULT '',
  code506 varchar(100) NOT NULL DEFAULT '',
  illdate varchar(100) NOT NULL DEFAULT '',
  illhouse varchar(100) NOT NULL DEFAULT '',
  illvill varchar(100) NOT NULL DEFAULT '',
  illtamb varchar(100) NOT NULL DEFAULT '',
  illampu varchar(100) NOT NULL DEFAULT '',
  illchan varchar(100) NOT NULL DEFAULT '',
  ptstat varchar(100) NOT NULL DEFAULT '',
  date_death varchar(100) NOT NULL DEFAULT '',
  complica varchar(100) NOT NULL DEFAULT '',
  organism varchar(100) NOT NULL DEFAULT '',
  d_update varchar(100) NOT NULL DEFAULT '',
  id INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  filename varchar(50) NOT NULL DEFAULT '',
  KEY filename (filename)
) DEFAULT CHARSET=tis620;
CREATE TABLE IF NOT EXISTS error_surveil (
  filename varchar(50) NOT NULL DEFAULT '',
  id INT NOT NULL,
  err_code varchar(50) NOT NULL DEFAULT '',
  KEY filename_id (filename, id)
) DEFAULT CHARSET=tis620;
CREATE TABLE IF NOT EXISTS all_surveil (
  pcucode varchar(100) NOT NULL DEFAULT '',
  cid varchar(100) NOT NULL DEFAULT '',
  pid varchar(100) NOT NULL DEFAULT '',
  seq varchar(100) NOT NULL DEFAULT '',
  date_serv varchar(100) NOT NULL DEFAULT '',
  diagcode varchar(100) NOT NULL DEFAULT '',
  code506 varchar(100) NOT NULL DEFAULT '',
  illdate varchar(100) NOT NULL DEFAULT '',
  illhouse varchar(100) NOT NULL DEFAULT '',
  illvill varchar(100) NOT NULL DEFAULT '',
  illtamb varchar(100) NOT NULL DEFAULT '',
  illampu varchar(100) NOT NULL DEFAULT '',
  illchan varchar(100) NOT NULL DEFAULT '',
  ptstat varchar(100) NOT NULL DEFAULT '',
  date_death varchar(100) NOT NULL DEFAULT '',
  complica varchar(100) NOT NULL DEFAULT '',
  organism varchar(100) NOT NULL DEFAULT '',
  d_update varchar(100) NOT NULL DEFAULT '',
  id INT NULL,
  filename varchar(50) NOT NULL DEFAULT '',
  KEY filename (filename)
) DEFAULT CHARSET=tis620;

-- NUTRI.TXT
CREATE TABLE IF NOT EXISTS nutritmp (
  pcucode varchar(100) NOT NULL DEFAULT '',
  pid varchar(100) NOT NULL DEFAULT '',
  seq varchar(100) NOT NULL DEFAULT '',
  date_serv varchar(100) NOT NULL DEFAULT '',
  agemonth varchar(100) NOT NULL DEFAULT '',
  weight varchar(100) NOT NULL DEFAULT '',
  height varchar(100) NOT NULL DEFAULT '',
  nlevel varchar(100) NOT NULL DEFAULT '',
  d_update varchar(100) NOT NULL DEFAULT '',
  cid varchar(100) NOT NULL DEFAULT '',
  id INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  filename varchar(50) NOT NULL DEFAULT '',
  KEY filename (filename)
) DEFAULT CHARSET=tis620;
CREATE TABLE IF NOT EXISTS error_nutri (
  filename varchar(50) NOT NULL DEFAULT '',
  id INT NOT NULL,
  err_code varchar(50) NOT NULL DEFAULT '',
  KEY filename_id (filename, id)
) DEFAULT CHARSET=tis620;
CREATE TABLE IF NOT EXISTS all_nutri (
  pcucode varchar(100) NOT NULL DEFAULT '',
  pid varchar(100) NOT NULL DEFAULT '',
  seq varchar(100) NOT NULL DEFAULT '',
  date_serv varchar(100) NOT NULL DEFAULT '',
  agemonth varchar(100) NOT NULL DEFAULT '',
  weight varchar(100) NOT NULL DEFAULT '',
  height varchar(100) NOT NULL DEFAULT '',
  nlevel varchar(100) NOT NULL DEFAULT '',
  d_update varchar(100) NOT NULL DEFAULT '',
  cid varchar(100) NOT NULL DEFAULT '',
  id INT NULL,
  filename varchar(50) NOT NULL DEFAULT '',
  KEY filename (filename)
) DEFAULT CHARSET=tis620;

-- DEATH.TXT
CREATE TABLE IF NOT EXISTS deathtmp (
  pcucode varchar(100) NOT NULL DEFAULT '',
  cid varchar(100) NOT NULL DEFAULT '',
  pid varchar(100) NOT NULL DEFAULT '',
  ddeath varchar(100) NOT NULL DEFAULT '',
  cdeath_a varchar(100) NOT NULL DEFAULT '',
  cdeath_b varchar(100) NOT NULL DEFAULT '',
  cdeath_c varchar(100) NOT NULL DEFAULT '',
  cdeath_d varchar(100) NOT NULL DEFAULT '',
  odisease varchar(100) NOT NULL DEFAULT '',
  cdeath varchar(100) NOT NULL DEFAULT '',
  pdeath varchar(100) NOT NULL DEFAULT '',
  d_update varchar(100) NOT NULL DEFAULT '',
  pregnancy varchar(100) NOT NULL DEFAULT '',
  id INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  filename varchar(50) NOT NULL DEFAULT '',
  KEY filename (filename)
) DEFAULT CHARSET=tis620;
CREATE TABLE IF NOT EXISTS error_death (
  filename varchar(50) NOT NULL DEFAULT '',
  id INT NOT NULL,
  err_code varchar(50) NOT NULL DEFAULT '',
  KEY filename_id (filename, id)
) DEFAULT CHARSET=tis620;
CREATE TABLE IF NOT EXISTS all_death (
  pcucode varchar(100) NOT NULL DEFAULT '',
  cid varchar(100) NOT NULL DEFAULT '',
  pid varchar(100) NOT NULL DEFAULT '',
  ddeath varchar(100) NOT NULL DEFAULT '',
  cdeath_a varchar(100) NOT NULL DEFAULT '',
  cdeath_b varchar(100) NOT NULL DEFAULT '',
  cdeath_c varchar(100) NOT NULL DEFAULT '',
  cdeath_d varchar(100) NOT NULL DEFAULT '',
  odisease varchar(100) NOT NULL DEFAULT '',
  cdeath varchar(100) NOT NULL DEFAULT '',
  pdeath varchar(100) NOT NULL DEFAULT '',
  d_update varchar(100) NOT NULL DEFAULT '',
  pregnancy varchar(100) NOT NULL DEFAULT '',
  id INT NULL,
  filename varchar(50) NOT NULL DEFAULT '',
  KEY filename (filename)
) DEFAULT CHARSET=tis620;

-- NCDSCREEN.TXT
CREATE TABLE IF NOT EXISTS ncdscreentmp (
  pcucode varchar(100) NOT NULL DEFAULT '',
  pid varchar(100) NOT NULL DEFAULT '',
  seq varchar(100) NOT NULL DEFAULT '',
  date_exam varchar(100) NOT NULL DEFAULT '',
  servplace varchar(100) NOT NULL DEFAULT '',
  smoke varchar(100) NOT NULL DEFAULT '',
  alcohol varchar(100) NOT NULL DEFAULT '',
  dmfamily varchar(100) NOT NULL DEFAULT '',
  htfamily varchar(100) NOT NULL DEFAULT '',
  weight varchar(100) NOT NULL DEFAULT '',
  height varchar(100) NOT NULL DEFAULT '',
  waist_cm varchar(100) NOT NULL DEFAULT '',
  bph_1 varchar(100) NOT NULL DEFAULT '',
  bpl_1 varchar(100) NOT NULL DEFAULT '',
  bph_2 varchar(100) NOT NULL DEFAULT '',
  bpl_2 varchar(100) NOT NULL DEFAULT '',
  bslevel varchar(100) NOT NULL DEFAULT '',
  bstest varchar(100) NOT NULL DEFAULT '',
  scrplace varchar(100) NOT NULL DEFAULT '',
  d_update varchar(100) NOT NULL DEFAULT '',
  cid varchar(100) NOT NULL DEFAULT '',
  id INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  filename varchar(50) NOT NULL DEFAULT '',
  KEY filename (filename)
) DEFAULT CHARSET=tis620;
CREATE TABLE IF NOT EXISTS error_ncdscreen (
  filename varchar(50) NOT NULL DEFAULT '',
  id INT NOT NULL,
  err_code varchar(50) NOT NULL DEFAULT '',
  KEY filename_id (filename, id)
) DEFAULT CHARSET=tis620;
CREATE TABLE IF NOT EXISTS all_ncdscreen (
  pcucode varchar(100) NOT NULL DEFAULT '',
  pid varchar(100) NOT NULL DEFAULT '',
  seq varchar(100) NOT NULL DEFAULT '',
  date_exam varchar(100) NOT NULL DEFAULT '',
  servplace varchar(100) NOT NULL DEFAULT '',
  smoke varchar(100) NOT NULL DEFAULT '',
  alcohol varchar(100) NOT NULL DEFAULT '',
  dmfamily varchar(100) NOT NULL DEFAULT '',
  htfamily varchar(100) NOT NULL DEFAULT '',
  weight varchar(100) NOT NULL DEFAULT '',
  height varchar(100) NOT NULL DEFAULT '',
  waist_cm varchar(100) NOT NULL DEFAULT '',
  bph_1 varchar(100) NOT NULL DEFAULT '',
  bpl_1 varchar(100) NOT NULL DEFAULT '',
  bph_2 varchar(100) NOT NULL DEFAULT '',
  bpl_2 varchar(100) NOT NULL DEFAULT '',
  bslevel varchar(100) NOT NULL DEFAULT '',
  bstest varchar(100) NOT NULL DEFAULT '',
  scrplace varchar(100) NOT NULL DEFAULT '',
  d_update varchar(100) NOT NULL DEFAULT '',
  cid varchar(100) NOT NULL DEFAULT '',
  id INT NULL,
  filename varchar(50) NOT NULL DEFAULT '',
  KEY filename (filename)
) DEFAULT CHARSET=tis620;

-- CHRONICFU.TXT
CREATE TABLE IF NOT EXISTS chronicfutmp (
  pcucode varchar(100) NOT NULL DEFAULT '',
  pid varchar(100) NOT NULL DEFAULT '',
  seq varchar(100) NOT NULL DEFAULT '',
  date_serv varchar(100) NOT NULL DEFAULT '',
  weight varchar(100) NOT NULL DEFAULT '',
  height varchar(100) NOT NULL DEFAULT '',
  waist_cm varchar(100) NOT NULL DEFAULT '',
  sbp varchar(100) NOT NULL DEFAULT '',
  dbp varchar(100) NOT NULL DEFAULT '',
  foot varchar(100) NOT NULL DEFAULT '',
  retina varchar(100) NOT NULL DEFAULT '',
  d_update varchar(100) NOT NULL DEFAULT '',
  cid varchar(100) NOT NULL DEFAULT '',
  id INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  filename varchar(50) NOT NULL DEFAULT '',
  KEY filename (filename)
) DEFAULT CHARSET=tis620;
CREATE TABLE IF NOT EXISTS error_chronicfu (
  filename varchar(50) NOT NULL DEFAULT '',
  id INT NOT NULL,
  err_code varchar(50) NOT NULL DEFAULT '',
  KEY filename_id (filename, id)
) DEFAULT CHARSET=tis620;
CREATE TABLE IF NOT EXISTS all_chronicfu (
  pcucode varchar(100) NOT NULL DEFAULT '',
  pid varchar(100) NOT NULL DEFAULT '',
  seq varchar(100) NOT NULL DEFAULT '',
  date_serv varchar(100) NOT NULL DEFAULT '',
  weight varchar(100) NOT NULL DEFAULT '',
  height varchar(100) NOT NULL DEFAULT '',
  waist_cm varchar(100) NOT NULL DEFAULT '',
  sbp varchar(100) NOT NULL DEFAULT '',
  dbp varchar(100) NOT NULL DEFAULT '',
  foot varchar(100) NOT NULL DEFAULT '',
  retina varchar(100) NOT NULL DEFAULT '',
  d_update varchar(100) NOT NULL DEFAULT '',
  cid varchar(100) NOT NULL DEFAULT '',
  id INT NULL,
  filename varchar(50) NOT NULL DEFAULT '',
  KEY filename (filename)
) DEFAULT CHARSET=tis620;

-- LABFU.TXT
CREATE TABLE IF NOT EXISTS labfutmp (
  pcucode varchar(100) NOT NULL DEFAULT '',
  pid varchar(100) NOT NULL DEFAULT '',
  seq varchar(100) NOT NULL DEFAULT '',
  date_serv varchar(100) NOT NULL DEFAULT '',
  labtest varchar(100) NOT NULL DEFAULT '',
  labresult varchar(100) NOT NULL DEFAULT '',
  d_update varchar(100) NOT NULL DEFAULT '',
  cid varchar(100) NOT NULL DEFAULT '',
  id INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  filename varchar(50) NOT NULL DEFAULT '',
  KEY filename (filename)
) DEFAULT CHARSET=tis620;
CREATE TABLE IF NOT EXISTS error_labfu (
  filename varchar(50) NOT NULL DEFAULT '',
  id INT NOT NULL,
  err_code varchar(50) NOT NULL DEFAULT '',
  KEY filename_id (filename, id)
) DEFAULT CHARSET=tis620;
CREATE TABLE IF NOT EXISTS all_labfu (
  pcucode varchar(100) NOT NULL DEFAULT '',
  pid varchar(100) NOT NULL DEFAULT '',
  seq varchar(100) NOT NULL DEFAULT '',
  date_serv varchar(100) NOT NULL DEFAULT '',
  labtest varchar(100) NOT NULL DEFAULT '',
  labresult varchar(100) NOT NULL DEFAULT '',
  d_update varchar(100) NOT NULL DEFAULT '',
  cid varchar(100) NOT NULL DEFAULT '',
  id INT NULL,
  filename varchar(50) NOT NULL DEFAULT '',
  KEY filename (filename)
) DEFAULT CHARSET=tis620;

-- Error codes that ModuleImport.RunProgress writes: CID CHECK, the refer codes, and <word><nn>
-- for each kind of fault (nn = 02 with or without the service period) each record type has.
SET NAMES utf8;
INSERT IGNORE INTO error_code (err_code, err_detail, err_solve) VALUES
  ('CID CHECK', 'เลขประจำตัวประชาชน (CID) ไม่ถูกต้องตามหลักการคำนวณเลขหลักสุดท้าย', 'แก้ไขเลขประจำตัวประชาชน 13 หลักให้ถูกต้อง'),
  ('RF01', 'รับส่งต่อ (REFERIN = 1) แต่รหัสสถานพยาบาลที่ส่งมา (REFINHOS) ไม่มีในตารางสถานพยาบาล', 'แก้ไข REFINHOS ให้เป็นรหัสสถานพยาบาลที่ถูกต้อง'),
  ('RF02', 'ส่งต่อ (REFEROUT = 1) แต่รหัสสถานพยาบาลที่ส่งต่อ (REFOUHOS) ไม่มีในตารางสถานพยาบาล', 'แก้ไข REFOUHOS ให้เป็นรหัสสถานพยาบาลที่ถูกต้อง');
INSERT IGNORE INTO error_code (err_code, err_detail, err_solve)
SELECT CONCAT(w.word, LEFT(k.nn, 2)), REPLACE(REPLACE(k.detail, '{d}', w.d), '{r}', w.r), k.solve
FROM (SELECT 'PE' word, '01,02d,04,05' nns, 'BIRTH' d, 'NATION, RELIGION, OCCUPA หรือ EDUCATE' r
  UNION ALL SELECT 'SE', '01,02s,03,04,05,07', 'DATE_SERV', 'CLINIC'
  UNION ALL SELECT 'DX', '01,02s,03,04,05,07', 'DATE_SERV', 'DIAGCODE'
  UNION ALL SELECT 'RX', '01,02s,03,04,05,07', 'DATE_SERV', 'DIDSTD'
  UNION ALL SELECT 'PX', '01,02s,03,04,05,07', 'DATE_SERV', 'PROCED'
  UNION ALL SELECT 'EP', '01,02s,03,04,05,07', 'DATE_SERV', 'VCCTYPE'
  UNION ALL SELECT 'FP', '01,02s,03,05,06,07', 'DATE_SERV', ''
  UNION ALL SELECT 'ANC', '01,02s,03,05,06,07', 'DATE_SERV', ''
  UNION ALL SELECT 'MCH', '01,03,05,06', '', ''
  UNION ALL SELECT 'PP', '01,03,05', '', ''
  UNION ALL SELECT 'CHRONIC', '01,02d,03,04,05', 'DATEDX', 'CHRONIC'
  UNION ALL SELECT 'SURVEIL', '01,02s,03,04,05,07', 'DATE_SERV', 'CODE506'
  UNION ALL SELECT 'NUTRI', '01,02s,03,05,07', 'DATE_SERV', ''
  UNION ALL SELECT 'DEATH', '01,02d,03,04,05', 'DDEATH', 'CDEATH'
  UNION ALL SELECT 'NCDSCREEN', '01,02s,03,05,07', 'DATE_EXAM', ''
  UNION ALL SELECT 'CHRONICFU', '01,02s,03,05,07', 'DATE_SERV', ''
  UNION ALL SELECT 'LABFU', '01,02s,03,05,07', 'DATE_SERV', '') w
JOIN (SELECT '01' nn, 'รหัสหน่วยบริการ (PCUCODE) ไม่ใช่รหัสหน่วยบริการที่ใช้งาน (ตามชื่อไฟล์ zip)' detail, 'แก้ไข PCUCODE ให้เป็นรหัสหน่วยบริการของตนเอง' solve
  UNION ALL SELECT '02d', 'วันที่ {d} ไม่ถูกต้อง', 'แก้ไขวันที่ให้เป็นวันที่จริงในรูปแบบ ปปปปดดวว (ปี ค.ศ.)'
  UNION ALL SELECT '02s', 'วันที่ {d} ไม่ถูกต้อง หรืออยู่นอกช่วง 1 ก.ค. 2556 - 30 มิ.ย. 2557', 'แก้ไขวันที่ให้เป็นรูปแบบ ปปปปดดวว (ปี ค.ศ.) และอยู่ในช่วง 20130701 - 20140630'
  UNION ALL SELECT '03', 'ไม่พบ PID ในแฟ้ม PERSON ของไฟล์เดียวกัน', 'เพิ่มข้อมูลบุคคลในแฟ้ม PERSON หรือแก้ไข PID ให้ตรงกัน'
  UNION ALL SELECT '04', 'รหัส {r} ไม่มีในตารางอ้างอิง', 'แก้ไขรหัสให้ตรงกับตารางอ้างอิง (เมนูตารางที่เกี่ยวข้อง)'
  UNION ALL SELECT '05', 'ข้อมูลซ้ำกับข้อมูลที่จัดเก็บลงฐานข้อมูลแล้วจากไฟล์อื่น', 'ตรวจสอบและลบข้อมูลที่ซ้ำ'
  UNION ALL SELECT '06', 'เพศในแฟ้ม PERSON ไม่ใช่หญิง (SEX ไม่ใช่ 2)', 'ตรวจสอบเพศในแฟ้ม PERSON หรือ PID ของผู้รับบริการ'
  UNION ALL SELECT '07', 'วันที่รับบริการอยู่ก่อนวันเกิดในแฟ้ม PERSON (อายุติดลบ)', 'ตรวจสอบวันเกิด (BIRTH) ในแฟ้ม PERSON หรือวันที่รับบริการ') k
ON FIND_IN_SET(k.nn, w.nns);
