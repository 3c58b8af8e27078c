-- YA0703 棚卸入力 マスター初期データ (会社 1)
-- 投入: psql -v ON_ERROR_STOP=1 -d ya0703 -f src/DB/YA0703_master.sql
INSERT INTO TENPO VALUES (1, 1, '本店'), (1, 2, '駅前店');
INSERT INTO TANTO VALUES (1, 1, '山田 太郎', 0, 1), (1, 2, '佐藤 花子', 1234, 9);
INSERT INTO BUMON VALUES (1, 10, '衣料', 1, 6), (1, 20, '雑貨', 2, 0), (1, 30, '食品', 0, 0);
INSERT INTO SONOTA VALUES (1, 6, 0, ''), (1, 8, 0, ''), (1, 6, 1, 'S'), (1, 6, 2, 'M'), (1, 6, 3, 'L'),
    (1, 8, 1, 'レッド'), (1, 8, 2, 'ブルー');
INSERT INTO SYOHN (KAISYA, TENPO, CD, NM, HINBAN, BUMON, SIRTAX, SETKUB, DKIN, DKINS, UKIN, UKINS,
    ZKOSU, COLONO, SIZENO, COLOR, SSIZE)
SELECT 1, t.CD, p.* FROM (VALUES
    (4901234567894, 'Tシャツ', 'TS-001', 10, 9, 0, 1000, 1100, 1980, 2178, 12, 1, 2, '赤', 'Ｍ'),
    (4901234567801, 'マグカップ', 'MG-010', 20, 2, 0, 300, 300, 800, 800, 5, 0, 0, '', ''),
    (4901234567818, 'クッキー', 'CK-100', 30, 0, 0, 200, 216, 400, 432, 30, 0, 0, '', ''),
    (1001, 'ギフトセット', 'GS-001', 20, 0, 1, 2300, 2500, 4760, 5156, 3, 0, 0, '', ''),
    (5555, '部門なし商品', 'XX-999', 99, 0, 0, 100, 110, 200, 220, 0, 0, 0, '', '')
) AS p(CD, NM, HINBAN, BUMON, SIRTAX, SETKUB, DKIN, DKINS, UKIN, UKINS, ZKOSU, COLONO, SIZENO, COLOR, SSIZE),
  TENPO t WHERE t.KAISYA = 1;
INSERT INTO SETMF SELECT 1, t.CD, 1001, s.* FROM (VALUES
    (1, 4901234567894, 2, 1000, 1100, 1980, 2178),
    (2, 4901234567801, 1, 300, 300, 800, 800)
) AS s(GYO, JAN, KOSU, DKIN, DKINS, UKIN, UKINS), TENPO t WHERE t.KAISYA = 1;
INSERT INTO SAIBAN VALUES (1, 'TNATZ', 0);
INSERT INTO SYSTEM VALUES (1, 1, 99, 0, 0, 0, 1, 0, 10);
