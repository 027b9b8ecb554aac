-- RAPPORTS, the table IxtaTra marks: one row per report number.
CREATE TABLE RAPPORTS (
    numero INTEGER PRIMARY KEY,
    envoye INTEGER NOT NULL DEFAULT 0,
    exclure INTEGER NOT NULL DEFAULT 0
);
