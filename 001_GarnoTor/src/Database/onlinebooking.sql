-- Online-booking database (MySQL/MariaDB) that OnlineBookingMain reads and writes: the tables that the
-- classes in timeslots/ map (XPO creates none, AutoCreateOption.None), and the names its raw SQL uses
-- as views or generated columns over those same rows.

CREATE TABLE ts_booking_calendars (
  id INT UNSIGNED NOT NULL PRIMARY KEY,
  user_id INT UNSIGNED NOT NULL,
  calendar_title VARCHAR(255) NULL,
  KEY user_id (user_id)
);

-- id: XPO writes 0 for a new day, which AUTO_INCREMENT numbers.
CREATE TABLE ts_booking_dates (
  id INT UNSIGNED NOT NULL AUTO_INCREMENT PRIMARY KEY,
  calendar_id INT UNSIGNED NOT NULL,
  `date` DATE NOT NULL,
  slot_length SMALLINT UNSIGNED NOT NULL DEFAULT 0,
  slot_limit SMALLINT UNSIGNED NOT NULL DEFAULT 0,
  lunch_break_start VARCHAR(10) NULL,
  lunch_break_end VARCHAR(10) NULL,
  price DECIMAL(10,2) NOT NULL DEFAULT 0,
  start_time VARCHAR(100) NULL,
  end_time VARCHAR(100) NULL,
  is_dayoff VARCHAR(100) NULL DEFAULT 'F',
  UNIQUE KEY calendar_id (calendar_id, `date`)
);

-- MPGUID: the practice appointment booked for this online booking (CHAR(36): read as a Guid).
-- Cancelled: set by the booking site.
CREATE TABLE ts_booking_bookings (
  id INT UNSIGNED NOT NULL PRIMARY KEY,
  calendar_id INT UNSIGNED NOT NULL,
  booking_total DECIMAL(10,2) NOT NULL DEFAULT 0,
  booking_deposit DECIMAL(10,2) NOT NULL DEFAULT 0,
  booking_tax DECIMAL(10,2) NOT NULL DEFAULT 0,
  customer_name VARCHAR(255) NULL,
  customer_email VARCHAR(255) NULL,
  customer_phone VARCHAR(255) NULL,
  customer_country INT UNSIGNED NOT NULL DEFAULT 0,
  customer_city VARCHAR(255) NULL,
  customer_address VARCHAR(255) NULL,
  customer_zip VARCHAR(255) NULL,
  customer_notes TEXT NULL,
  cc_type VARCHAR(255) NULL,
  cc_num VARCHAR(255) NULL,
  cc_exp VARCHAR(255) NULL,
  cc_code VARCHAR(255) NULL,
  txn_id VARCHAR(255) NULL,
  processed_on DATETIME NULL,
  reminder_email TINYINT UNSIGNED NOT NULL DEFAULT 0,
  reminder_sms TINYINT UNSIGNED NOT NULL DEFAULT 0,
  created DATETIME NULL,
  booking_status VARCHAR(100) NULL,
  payment_method VARCHAR(100) NULL,
  payment_option VARCHAR(100) NULL,
  MPGUID CHAR(36) NULL,
  Cancelled TINYINT NOT NULL DEFAULT 0,
  KEY calendar_id (calendar_id)
);

CREATE TABLE ts_booking_bookings_slots (
  id INT UNSIGNED NOT NULL PRIMARY KEY,
  booking_id INT UNSIGNED NOT NULL,
  booking_date DATE NOT NULL,
  start_ts INT UNSIGNED NOT NULL DEFAULT 0,
  end_ts INT UNSIGNED NOT NULL DEFAULT 0,
  start_time TIME NULL,
  end_time TIME NULL,
  UNIQUE KEY booking_id (booking_id, booking_date)
);

-- Class mpappointments (no Persistent name): the slot copied from a practice appointment and that
-- appointment's GUID; the raw SQL reads them as booking_id and GUID.
CREATE TABLE mpappointments (
  SlotID INT NOT NULL PRIMARY KEY,
  AppointmentGUID VARCHAR(100) NULL,
  booking_id INT AS (SlotID) VIRTUAL,
  GUID VARCHAR(100) AS (AppointmentGUID) VIRTUAL
);

CREATE VIEW calendars AS SELECT id, user_id, calendar_title FROM ts_booking_calendars;

CREATE VIEW dates AS SELECT d.*, d.`date` AS date1 FROM ts_booking_dates d;

CREATE VIEW booking_slots AS
  SELECT s.id, s.booking_id, s.booking_date, s.start_time, s.end_time, s.start_ts, s.end_ts, b.calendar_id
  FROM ts_booking_bookings_slots s JOIN ts_booking_bookings b ON b.id = s.booking_id;

-- The online bookings, one row a booked day, read by position: 1 practitioner, 2 status, 3-6 customer,
-- 8 booking id, 10 date, 11-12 start and end time, 13 MPGUID.
CREATE VIEW xx AS
  SELECT s.id AS slot_id, b.calendar_id, b.booking_status, b.customer_name, b.customer_email,
    b.customer_phone, b.customer_notes, b.created, b.id, s.booking_date AS sta, s.booking_date,
    s.start_time, s.end_time, b.MPGUID, b.Cancelled
  FROM ts_booking_bookings b JOIN ts_booking_bookings_slots s ON s.booking_id = b.id;
