-- CalendarAdmin database: the tables, the first administrator and the stored procedures of the
-- category page. SQL Server's dialect; batches are separated by GO.
CREATE TABLE user_master (
    id INT IDENTITY(1,1) PRIMARY KEY,
    UserID NVARCHAR(50) NOT NULL,
    UPassword NVARCHAR(50) NOT NULL,
    UserFirstName NVARCHAR(100),
    UserLastName NVARCHAR(100),
    UserEmailid NVARCHAR(200),
    user_type NVARCHAR(1),
    Createdby INT
)
GO
CREATE TABLE event_category (
    category_id INT IDENTITY(1,1) PRIMARY KEY,
    display_order INT,
    category_text NVARCHAR(200),
    status BIT
)
GO
CREATE TABLE event_master (
    event_id INT IDENTITY(1,1) PRIMARY KEY,
    event_title NVARCHAR(500),
    event_category INT,
    short_description NVARCHAR(MAX),
    long_description NVARCHAR(MAX),
    status BIT,
    iscoming_soon BIT,
    is_everyday BIT,
    on_sundays BIT,
    on_mondays BIT,
    on_tuesdays BIT,
    on_wednesdays BIT,
    on_thursdays BIT,
    on_fridays BIT,
    on_saturdays BIT,
    timing NVARCHAR(500),
    created_by INT,
    created_on DATETIME,
    del_status BIT,
    dt_range_status BIT
)
GO
CREATE TABLE event_daterange (
    date_range_id INT IDENTITY(1,1) PRIMARY KEY,
    event_id INT,
    start_date DATETIME,
    end_date DATETIME
)
GO
CREATE TABLE event_contacts (
    contact_id INT IDENTITY(1,1) PRIMARY KEY,
    event_id INT,
    contact_name NVARCHAR(200),
    contact_emailid NVARCHAR(200),
    contact_phoneno NVARCHAR(50)
)
GO
CREATE TABLE event_urls (
    url_id INT IDENTITY(1,1) PRIMARY KEY,
    event_id INT,
    url_title NVARCHAR(200),
    url_link NVARCHAR(1000)
)
GO
CREATE TABLE event_logo (
    event_logo_id INT IDENTITY(1,1) PRIMARY KEY,
    event_id INT,
    event_graphics VARBINARY(MAX)
)
GO
CREATE TABLE event_sponsors_logo (
    sponsors_id INT IDENTITY(1,1) PRIMARY KEY,
    event_id INT,
    sponsor_graphics VARBINARY(MAX)
)
GO
CREATE TABLE WeekDayHolidays (
    Holiday_ID INT IDENTITY(1,1) PRIMARY KEY,
    Holiday_Day_No INT,
    Message NVARCHAR(500)
)
GO
CREATE TABLE holiday_exception (
    rangeid INT IDENTITY(1,1) PRIMARY KEY,
    weekday_id INT,
    startdate DATETIME,
    enddate DATETIME,
    status BIT,
    ceatedby INT,
    createdon DATETIME
)
GO
CREATE TABLE SingleDayClosing (
    ClosedDayID INT IDENTITY(1,1) PRIMARY KEY,
    ClosedDate DATETIME,
    Message NVARCHAR(500)
)
GO
INSERT INTO user_master (UserID, UPassword, UserFirstName, UserLastName, UserEmailid, user_type)
VALUES ('admin', 'admin', 'First', 'Administrator', 'admin@localhost', 'a')
GO
-- Moves the active category one place up: it swaps display_order with the active category
-- just above it.
CREATE PROCEDURE SP_UPDATE_DISPLAYORDER @CatID INT
AS
UPDATE event_category
SET display_order = CASE WHEN event_category.category_id = s.cur_id THEN s.prev_order ELSE s.cur_order END
FROM (SELECT c.category_id AS cur_id, c.display_order AS cur_order, p.category_id AS prev_id, p.display_order AS prev_order
      FROM event_category c
      JOIN event_category p ON p.status = 'True' AND p.display_order =
          (SELECT MAX(m.display_order) FROM event_category m WHERE m.status = 'True' AND m.display_order < c.display_order)
      WHERE c.category_id = @CatID) s
WHERE event_category.category_id IN (s.cur_id, s.prev_id)
GO
-- Takes the category out of the active list; events keep their category.
CREATE PROCEDURE SP_DELETE_CATEGORY @CatID INT
AS
UPDATE event_category SET status = 'False' WHERE category_id = @CatID
GO
