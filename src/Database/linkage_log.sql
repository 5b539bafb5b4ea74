-- The database, its user and the linkage_log table that MOJAMI reads and writes. The columns
-- stand in the order Timer1_Tick reads them by index.
CREATE DATABASE IF NOT EXISTS torroro_db CHARACTER SET utf8mb4;
CREATE USER IF NOT EXISTS 'torroro_db'@'localhost' IDENTIFIED BY 'torroro_local';
CREATE USER IF NOT EXISTS 'torroro_db'@'127.0.0.1' IDENTIFIED BY 'torroro_local';
GRANT ALL PRIVILEGES ON torroro_db.* TO 'torroro_db'@'localhost';
GRANT ALL PRIVILEGES ON torroro_db.* TO 'torroro_db'@'127.0.0.1';

CREATE TABLE IF NOT EXISTS torroro_db.linkage_log (
    id INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
    card_id VARCHAR(13) NOT NULL,
    target_id VARCHAR(13) NOT NULL,
    office_code VARCHAR(5) NOT NULL,
    service_code VARCHAR(3) NOT NULL,
    version_code VARCHAR(2) NOT NULL,
    action VARCHAR(20) NOT NULL,
    state VARCHAR(10) NOT NULL,
    note MEDIUMTEXT,
    time TIMESTAMP NOT NULL DEFAULT CURRENT_TIMESTAMP,
    user_id VARCHAR(50),
    org_id VARCHAR(50),
    KEY card_state (card_id, state)
) CHARACTER SET utf8mb4;
