-- Tables and routine of theatredisplay.aspx, with sample data. start.sh loads it into a fresh database.
CREATE TABLE hospitalsettings (hospitalcode text NOT NULL);
CREATE TABLE theatre (thc_code text PRIMARY KEY, thc_hocode text NOT NULL, thc_desc text NOT NULL);
CREATE TABLE patient (pt_no text PRIMARY KEY, ptname text, shortname text);
CREATE TABLE theatrestatus (tdc_code text PRIMARY KEY, tdc_dispname text, tdc_desc text NOT NULL);
CREATE TABLE theatrebooking (
    tbd_id serial PRIMARY KEY,
    tbd_ptno text NOT NULL REFERENCES patient,
    tbd_thcode text NOT NULL REFERENCES theatre,
    tbd_status text NOT NULL REFERENCES theatrestatus,
    tbc_shtname text DEFAULT 'N', -- 'Y': the screen shows the patient's short name
    tbd_edddate time
);

-- The bookings of a hospital's theatres: all of them when thcode is '', that theatre's alone otherwise.
CREATE FUNCTION DisplayTheatreStatus_TV(hocode text, thcode text)
RETURNS TABLE (PT_NO text, ptname text, tbc_shtname text, SHORTNAME text, TDC_DISPNAME text,
               TDC_DESC text, Thc_Desc text, TBD_EDDDATE time) AS $$
    SELECT p.pt_no, p.ptname, b.tbc_shtname, p.shortname, s.tdc_dispname, s.tdc_desc, t.thc_desc, b.tbd_edddate
    FROM theatrebooking b
    JOIN patient p ON p.pt_no = b.tbd_ptno
    JOIN theatre t ON t.thc_code = b.tbd_thcode
    JOIN theatrestatus s ON s.tdc_code = b.tbd_status
    WHERE t.thc_hocode = hocode AND (thcode = '' OR t.thc_code = thcode)
    ORDER BY b.tbd_edddate, b.tbd_id
$$ LANGUAGE sql STABLE;

INSERT INTO hospitalsettings VALUES ('CGH');
INSERT INTO theatre VALUES ('TH1', 'CGH', 'Theatre 1'), ('TH2', 'CGH', 'Theatre 2');
INSERT INTO theatrestatus VALUES ('W', 'Waiting', 'Waiting'), ('T', 'In Theatre', 'InTheatre'),
    ('R', 'In Recovery', 'Recovery'), ('D', 'Ready to go', 'Ready');
INSERT INTO patient VALUES ('P1001', 'Mary Jones', 'M. J.'), ('P1002', 'John Smith', 'J. S.'),
    ('P1003', 'Anna Brown', 'A. B.'), ('P1004', 'Peter Green', 'P. G.'), ('P1005', 'Sara White', 'S. W.');
INSERT INTO theatrebooking (tbd_ptno, tbd_thcode, tbd_status, tbc_shtname, tbd_edddate) VALUES
    ('P1001', 'TH1', 'R', 'N', '08:30'), ('P1002', 'TH1', 'T', 'N', '10:00'),
    ('P1003', 'TH2', 'T', 'Y', '09:15'), ('P1004', 'TH2', 'W', 'N', '11:30'),
    ('P1005', 'TH1', 'D', 'N', '07:45');
