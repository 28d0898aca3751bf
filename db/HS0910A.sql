-- HS0910A: the tables and a few sample rows (invoices of November 2026). db/setup.sh loads this
-- afresh.
DROP TABLE IF EXISTS SYSTM, TENPO, KMF, COLOR, SIZE, KISETU, TANI, SAIBAN, SEIKY;

CREATE TABLE SYSTM (KAISYA int PRIMARY KEY, NM text, ADDR1 text, ADDR2 text, ZIPCD text, TEL text, FAX text, HASU int);
CREATE TABLE TENPO (KAISYA int, CD int, FBANK text, FSTEN text, KKUBN int, FKOZA bigint, PRIMARY KEY (KAISYA, CD));
CREATE TABLE KMF (KAISYA int, CD bigint, ZIPCD text, ADDR1 text, ADDR2 text, PRIMARY KEY (KAISYA, CD));
CREATE TABLE COLOR (CD int PRIMARY KEY, NM text);
CREATE TABLE SIZE (CD int PRIMARY KEY, NM text);
CREATE TABLE KISETU (CD int PRIMARY KEY, NM text);
CREATE TABLE TANI (CD int PRIMARY KEY, NM text);
-- The invoice counter is the row KBN = 999.
CREATE TABLE SAIBAN (KBN int PRIMARY KEY, SEQ int);
-- A customer's balances sit on its TYPE 0 row, its sales on its TYPE 1 rows.
CREATE TABLE SEIKY (SKUBN_CD bigint, KYAKUCD bigint, KYAKUNM text, ZENZAN numeric, NYU numeric,
  KURI_TAISYOU_D numeric, KURI_TAISYOU_S numeric, KURI_TAISYOU_H numeric,
  TAISYOU_D numeric, TAISYOU_S numeric, TAISYOU_H numeric, SKUBN1 int, SKUBN2 int, SKUBN3 int,
  TYPE int, SDATE int, KUBNNM text, DENP int, LINE int, JANNM text, KOSU numeric, URKEI numeric,
  URKIN numeric, JAN_TANI int);

INSERT INTO SYSTM VALUES (1, '株式会社見本商事', '東京都千代田区丸の内1-1', '見本ビル3F', '100-0005', '03-1234-5678', '03-1234-5679', 0);
INSERT INTO TENPO VALUES (1, 1, '見本銀行', '本店', 0, 1234567);
INSERT INTO KMF VALUES (1, 1, '150-0001', '東京都渋谷区神宮前1-2', '見本マンション101'), (1, 2, '530-0001', '大阪府大阪市北区梅田3-4', '');
INSERT INTO COLOR VALUES (1, '黒'), (2, '白');
INSERT INTO SIZE VALUES (1, 'S'), (2, 'M');
INSERT INTO KISETU VALUES (1, '春夏'), (2, '秋冬');
INSERT INTO TANI VALUES (1, '個'), (2, '枚');
INSERT INTO SAIBAN VALUES (999, 0);
INSERT INTO SEIKY VALUES
  (1, 101, '山田商店', 10000, 8000, 1000, 0, 0, 0, 0, 0, 1, 1, 1, 0, 20261101, '', 0, 0, '', 0, 0, 0, 0),
  (1, 101, '山田商店', 0, 0, 0, 0, 0, 3000, 0, 0, 1, 1, 1, 1, 20261105, '売上', 1, 1, 'シャツ', 2, 3000, 1500, 1),
  (1, 101, '山田商店', 0, 0, 0, 0, 0, 0, 2200, 0, 1, 1, 1, 1, 20261105, '売上', 1, 2, 'ズボン', 1, 2200, 2200, 2),
  (1, 101, '山田商店', 0, 0, 0, 0, 0, 0, 0, 500, 1, 1, 1, 1, 20261112, '売上', 2, 1, '商品券', 1, 500, 500, 1),
  (1, 101, '山田商店', 0, 0, 0, 0, 0, 0, 0, 0, 1, 1, 1, 1, 20261120, '入金', 3, 1, '振込', 0, 0, 0, 0),
  (1, 101, '山田商店', 0, 0, 0, 0, 0, 0, 0, 0, 1, 1, 1, 1, 20261125, '売上', 4, 99999999, '伝票計', 0, 0, 0, 0),
  (1, 102, '鈴木洋品', 5000, 5000, 0, 0, 0, 0, 0, 0, 1, 1, 1, 0, 20261101, '', 0, 0, '', 0, 0, 0, 0),
  (1, 102, '鈴木洋品', 0, 0, 0, 0, 0, 1000, 0, 0, 1, 1, 1, 1, 20261110, '売上', 5, 1, '靴下', 4, 1000, 250, 1),
  (1, 102, '鈴木洋品', 0, 0, 0, 0, 0, 0, 1100, 0, 1, 1, 1, 1, 20261110, '売上', 5, 2, '帽子', 1, 1100, 1100, 1),
  (1, 102, '鈴木洋品', 0, 0, 0, 0, 0, 0, 0, 300, 1, 1, 1, 1, 20261118, '売上', 6, 1, '送料', 1, 300, 300, 0),
  (2, 201, '高橋衣料', 2000, 1000, 0, 0, 0, 0, 0, 0, 2, 2, 2, 0, 20261101, '', 0, 0, '', 0, 0, 0, 0),
  (2, 201, '高橋衣料', 0, 0, 0, 0, 0, 2000, 0, 0, 2, 2, 2, 1, 20261103, '売上', 7, 1, 'コート', 1, 2000, 2000, 2),
  (2, 201, '高橋衣料', 0, 0, 0, 0, 0, 0, 550, 0, 2, 2, 2, 1, 20261103, '売上', 7, 2, '手袋', 1, 550, 550, 1),
  (2, 201, '高橋衣料', 0, 0, 0, 0, 0, 0, 0, 100, 2, 2, 2, 1, 20261115, '売上', 8, 1, '包装', 1, 100, 100, 0);
