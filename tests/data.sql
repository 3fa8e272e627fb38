-- Test data (company 1), also a sample for trying the program: three stores, two 品番 with two
-- JAN each, a stocktake before the period 2026/12/01-05, purchases, a transfer, daily sales and
-- a markdown of JAN 4901 at store 1 on 2026/12/03.
TRUNCATE TENPO, TANTO, BUMON, HINBAN, SNAME, SYOHN, BAIHEN_ZAIHYO, SITZM, IDOTZ, URTZM, ZAITZ, TANRI;
INSERT INTO TENPO VALUES (1, 1, '本店'), (1, 2, '駅前店'), (1, 3, '郊外店');
INSERT INTO TANTO VALUES (1, 1, '山田太郎');
INSERT INTO BUMON VALUES (1, 10, 0);
INSERT INTO HINBAN VALUES (1, 100, 'A100', 'シャツ'), (1, 100, 'B200', 'パンツ');
INSERT INTO SNAME VALUES (1, 8, 1, '赤'), (1, 8, 2, '青'), (1, 8, 3, '黒'), (1, 8, 4, '白'),
                         (1, 6, 1, 'M'), (1, 6, 2, 'L');
INSERT INTO SYOHN (KAISYA, TENPO, CD, NM, HINBAN, MAKER, BUMON, COLONO, SIZENO, SSDATE)
    SELECT 1, t, j.cd, j.nm, j.hinban, 100, 10, j.colono, j.sizeno, j.ssdate
      FROM generate_series(1, 3) t,
           (VALUES (4901, 'シャツ赤M', 'A100', 1, 1, 20261120), (4902, 'シャツ青L', 'A100', 2, 2, 20261120),
                   (4903, 'パンツ黒M', 'B200', 3, 1, 20261125), (4904, 'パンツ白L', 'B200', 4, 2, 20261125))
           AS j (cd, nm, hinban, colono, sizeno, ssdate);
INSERT INTO TANRI VALUES (1, 1, 20261110, 0), (1, 2, 20261110, 0);
INSERT INTO ZAITZ VALUES (1, 1, 4901, 20261110, 0, 1, 1000, 3000);
INSERT INTO SITZM VALUES (1, 1, 4901, 20261120, 1, 0, 10, 10000, 30000), (1, 2, 4901, 20261120, 1, 0, 6, 6000, 18000),
                         (1, 1, 4902, 20261120, 1, 0, 4, 4000, 12000), (1, 1, 4903, 20261125, 1, 0, 3, 6000, 15000),
                         (1, 2, 4904, 20261125, 1, 0, 2, 4000, 10000);
INSERT INTO IDOTZ VALUES (1, 1, 4902, 20261201, 1, 0, -1, -1000, -3000), (1, 2, 4902, 20261201, 1, 0, 1, 1000, 3000);
INSERT INTO URTZM VALUES (1, 1, 4901, 20261130, 1, 0, 1, 1000, 3000, 3000),
                         (1, 1, 4901, 20261201, 1, 0, 2, 2000, 6000, 6000),
                         (1, 1, 4901, 20261202, 1, 20261203, 5, 5000, 15000, 15000),
                         (1, 1, 4901, 20261203, 1, 0, 1, 1000, 3000, 2000),
                         (1, 2, 4901, 20261202, 1, 0, 3, 3000, 9000, 9000),
                         (1, 2, 4901, 20261204, 1, 0, 1, 1000, 3000, 2000),
                         (1, 1, 4902, 20261204, 1, 0, 3, 3000, 9000, 9000),
                         (1, 2, 4902, 20261205, 1, 0, 1, 1000, 3000, 3000),
                         (1, 1, 4903, 20261202, 1, 0, 3, 6000, 15000, 15000),
                         (1, 2, 4904, 20261203, 1, 0, 2, 4000, 10000, 10000);
INSERT INTO BAIHEN_ZAIHYO VALUES (1, 1, 4901, 20261203, 3000, 2000, 1);
