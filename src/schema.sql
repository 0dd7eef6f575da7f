-- The point-of-sale cash rows and the articles of the accounting vouchers.
CREATE TABLE IF NOT EXISTS poscash (
    id serial PRIMARY KEY,
    cashdate date NOT NULL,
    amount numeric(18, 2) NOT NULL,
    description text NOT NULL DEFAULT ''
);

CREATE TABLE IF NOT EXISTS docarticle (
    id serial PRIMARY KEY,
    docnumber integer NOT NULL,
    poscashid integer NOT NULL REFERENCES poscash (id),
    articledate date NOT NULL,
    amount numeric(18, 2) NOT NULL,
    description text NOT NULL
);
