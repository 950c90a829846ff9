<?php
// Stand-in for the CRM web service: runs the posted SQL and replies the affected row count.
require 'db.php';
$db->query($_POST['sSelect']);
echo $db->affected_rows;
