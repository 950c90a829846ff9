<?php
// Stand-in for the CRM web service: runs the posted SQL and replies the column names, then the rows.
require 'db.php';
$result = $db->query($_POST['sSelect']);
$lines = [implode('^%^%', array_column($result->fetch_fields(), 'name'))];
foreach ($result->fetch_all() as $row) {
    $lines[] = implode('^%^%', $row);
}
echo implode('^^%^', $lines);
