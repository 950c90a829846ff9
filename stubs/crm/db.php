<?php
// Stand-in for the CRM web service: the connection every endpoint shares, to the local MariaDB as root.
mysqli_report(MYSQLI_REPORT_OFF);
$db = @new mysqli('localhost', 'root', '', 'sugarcrm');
