-- The tables that mFrm集計合計's SQL reads, with the columns it names.

-- 売上集計 (sales, tenders, points, other kinds by KUBN / DKUBN)
CREATE TABLE URTZT (
    KAISYA  NUMBER(4),
    S_DATE  NUMBER(8),
    UTIME   NUMBER(6),
    TENPO   NUMBER(5),
    REGNO   NUMBER(4),
    DENP    NUMBER(10),
    GYO     NUMBER(4),
    KUBN    NUMBER(3),
    DKUBN   NUMBER(3),
    TANTO   NUMBER(13),
    KYAKU   NUMBER(13),
    CCD     NUMBER(13),
    KYKSO   NUMBER(3),
    DATA1   NUMBER(13),
    DATA2   NUMBER(13),
    DATA3   NUMBER(13),
    DATA4   NUMBER(13),
    DATA5   NUMBER(13),
    DATA6   NUMBER(13),
    DATA7   NUMBER(13),
    DATA8   NUMBER(13),
    DATA9   NUMBER(13),
    DATA10  NUMBER(13),
    DATA11  NUMBER(13),
    DELDATE NUMBER(8)  DEFAULT 0
);

-- 出荷集計 (shipments)
CREATE TABLE SITZT (
    KAISYA        NUMBER(4),
    S_DATE        NUMBER(8),
    TENPO         NUMBER(5),
    SIIRE         NUMBER(7),
    TANTO         NUMBER(13),
    DENP          NUMBER(10),
    KUBN          NUMBER(3),
    TKOSU         NUMBER(13),
    TDKEI         NUMBER(13),
    TDKEIS        NUMBER(13),
    SZEI_TAISYO_D NUMBER(13),
    UZEI_TAISYO_D NUMBER(13),
    HZEI_TAISYO_D NUMBER(13),
    TAXKIN        NUMBER(13),
    TDKEIN        NUMBER(13),
    NEBIKI        NUMBER(13),
    SORYO         NUMBER(13),
    DELDATE       NUMBER(8)  DEFAULT 0
);

-- 名称 (MAIN 5: time zones SUB from UTIME VALUE1 to VALUE2)
CREATE TABLE SNAME (
    KAISYA NUMBER(4),
    MAIN   NUMBER(4),
    SUB    NUMBER(4),
    VALUE1 NUMBER(13),
    VALUE2 NUMBER(13)
);

-- 顧客マスター (customer number CD, customer code CCD, district CHIKU)
CREATE TABLE KMF (
    KAISYA NUMBER(4),
    CD     NUMBER(13),
    CCD    NUMBER(13),
    CHIKU  NUMBER(5)
);

-- 店舗マスター (store CD, store group GRUP, business type GYOUTAICD)
CREATE TABLE TENPO (
    KAISYA    NUMBER(4),
    CD        NUMBER(5),
    GRUP      NUMBER(3),
    GYOUTAICD NUMBER(3)
);
