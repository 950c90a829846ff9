<?php
// Stand-in for the CRM web service: the same as insert.php.
require 'insert.php';
