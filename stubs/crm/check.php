<?php
// Stand-in for the CRM web service: "2" when its database answers.
require 'db.php';
echo !$db->connect_errno && $db->query('SELECT 1') ? '2' : '0';
